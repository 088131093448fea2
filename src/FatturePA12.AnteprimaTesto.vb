' Builds a readable, indented text preview of the electronic invoice from the form's controls and
' grids, and stores it in VARTextbox2. The header sections (transmission, supplier, supplier's
' fiscal representative, customer, intermediary) are read from text boxes, radio buttons, check
' boxes and the VARCombobox copies. After that, each row of DataGridView1 is one invoice: its code
' in column 1 becomes the key k, and rows of the other grids are matched to it through their own
' column 1. For the VAT summary, the DatiRiepilogoLinee table is cleared and refilled through
' objConnectionFTPA for each invoice, then queried by rate and by nature. The shared flag UNO is
' reset around each section so that a heading is printed only once.
Imports System.Data.OleDb

Partial Public Class FatturePA12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the whole preview in the local string Riga by repeated concatenation, and publishes
    ''' it only at the end, so a failure partway through leaves VARTextbox2 unchanged. The database
    ''' connection is opened and closed inside the per-invoice loop, once for each invoice that
    ''' reaches the summary step.
    ''' </summary>
    Private Sub VisualizzazioneCiaro()
        ' The boxes below reach both previews (this one and VisualizzazioneXML) through these copies.
        VARCombobox2 = ComboBox2.Text : VARCombobox4 = ComboBox4.Text : VARCombobox5 = ComboBox5.Text
        VARCombobox6 = ComboBox6.Text : VARCombobox7 = ComboBox7.Text : VARCombobox8 = ComboBox8.Text
        VARCombobox9 = ComboBox9.Text : VARCombobox10 = ComboBox10.Text : VARCombobox34 = ComboBox34.Text
        ' y walks the invoice grid, and x is set equal to y at the top of each invoice. j and l
        ' are reused as row indices by several inner loops, so an inner loop must never be nested
        ' inside another loop that uses the same variable.
        Dim j, x, y As Integer
        Dim Riga As String
        Dim SpazioAvanti, Carattere As String
        ' One indentation level is four spaces. Nested fields repeat it two or three times, which
        ' gives the preview its outline shape.
        SpazioAvanti = "    "
        ' Carattere holds the explanatory suffix printed after a code, for example " (sconto)". It
        ' is shared by every section below and set just before the lines that print it.
        Carattere = ""
        Riga = ""
        Riga = Riga & "Dati relativi alla trasmissione" & vbCrLf
        ' The country code and the identifier are joined with no separator. For example, "IT" and
        ' "01234567890" print as IT01234567890.
        Riga = Riga & SpazioAvanti & "Identificativo del trasmittente: " & VARCombobox1 & TextBox3.Text & vbCrLf
        ' Removes the placeholder mask, so an untouched field prints as an empty value. A real
        ' value such as 00001 contains no NNNNN and prints unchanged.
        Riga = Riga & SpazioAvanti & "Progressivo di invio: " & TextBox4.Text.Replace("NNNNN", "") & vbCrLf
        Riga = Riga & SpazioAvanti & "Formato trasmissione: " & TextBox5.Text & vbCrLf
        Riga = Riga & SpazioAvanti & "Codice Amministrazione desatinataria: " & TextBox6.Text & vbCrLf
        ' The three contact fields are optional and print only when the box holds some text.
        If Not TextBox7.Text = "" Then
            Riga = Riga & SpazioAvanti & "Contatto telefonico del trasmittente: " & TextBox7.Text & vbCrLf
        End If
        If Not TextBox8.Text = "" Then
            Riga = Riga & SpazioAvanti & "Contatto e-mail del trasmittente: " & TextBox8.Text & vbCrLf
        End If
        If Not TextBox209.Text = "" Then
            Riga = Riga & SpazioAvanti & "Contatto PEC del trasmittente: " & TextBox209.Text & vbCrLf
        End If

        Riga = Riga & vbCrLf
        Riga = Riga & "Dati del cedente/prestatore" & vbCrLf
        'dati anagrafici
        Riga = Riga & SpazioAvanti & "Dati Anagrafici" & vbCrLf
        ' The VAT identifier is built the same way as the transmitter's: the combo-box country
        ' code followed directly by the text box value.
        Riga = Riga & SpazioAvanti & SpazioAvanti & "Identificativo fiscale ai fini IVA: " & VARCombobox2 & TextBox11.Text & vbCrLf
        If Not TextBox12.Text = "" Then
            Riga = Riga & SpazioAvanti & SpazioAvanti & "Codice fiscale: " & TextBox12.Text & vbCrLf
        End If
        ' RadioButton1 picks between a company name and a personal name. Title and EORI code exist
        ' only in the personal branch, so a company never prints them.
        If RadioButton1.Checked Then
            Riga = Riga & SpazioAvanti & SpazioAvanti & "Denominazione: " & TextBox13.Text & vbCrLf
        Else
            Riga = Riga & SpazioAvanti & SpazioAvanti & "Nome: " & TextBox14.Text & vbCrLf
            Riga = Riga & SpazioAvanti & SpazioAvanti & "Cognome: " & TextBox15.Text & vbCrLf
            If Not TextBox16.Text = "" Then
                Riga = Riga & SpazioAvanti & SpazioAvanti & "Titolo: " & TextBox16.Text & vbCrLf
            End If
            If Not TextBox17.Text = "" Then
                Riga = Riga & SpazioAvanti & SpazioAvanti & "codEORI: " & TextBox17.Text & vbCrLf
            End If
        End If
        If Not TextBox18.Text = "" Then
            Riga = Riga & SpazioAvanti & SpazioAvanti & "Albo professionale: " & TextBox18.Text & vbCrLf
        End If
        If Not TextBox19.Text = "" Then
            Riga = Riga & SpazioAvanti & SpazioAvanti & "Provincia albo: " & TextBox19.Text & vbCrLf
        End If
        If Not TextBox20.Text = "" Then
            Riga = Riga & SpazioAvanti & SpazioAvanti & "Numero iscrizione albo: " & TextBox20.Text & vbCrLf
        End If
        ' The registration date is printed only when the box is neither empty nor still showing
        ' the AAAA-MM-GG input mask.
        If Not TextBox21.Text = "" And Not TextBox21.Text = "AAAA-MM-GG" Then
            Riga = Riga & SpazioAvanti & SpazioAvanti & "Data iscrizione albo: " & TextBox21.Text & vbCrLf
        End If
        Riga = Riga & SpazioAvanti & SpazioAvanti & "Regime fiscale: " & TextBox22.Text & vbCrLf

        'dati della sede
        Riga = Riga & SpazioAvanti & "Dati della sede" & vbCrLf
        ' The street and the house number are joined by a comma with no space, for example "Via
        ' Roma,10".
        Riga = Riga & SpazioAvanti & SpazioAvanti & "Indirizzo: " & TextBox23.Text & "," & TextBox24.Text & vbCrLf
        Riga = Riga & SpazioAvanti & SpazioAvanti & "CAP: " & TextBox25.Text & vbCrLf
        Riga = Riga & SpazioAvanti & SpazioAvanti & "Comune: " & TextBox26.Text & vbCrLf
        ' The province line appears only when the country text is exactly "IT". The country line
        ' itself is printed whatever the country is.
        If VARCombobox3 = "IT" Then
            Riga = Riga & SpazioAvanti & SpazioAvanti & "Provincia: " & TextBox27.Text & vbCrLf
        End If
        Riga = Riga & SpazioAvanti & SpazioAvanti & "Nazione: " & VARCombobox3 & vbCrLf
        ' When CheckBox4 is ticked, every field of the permanent-establishment block is printed,
        ' including empty ones and the province, whatever the country.
        If CheckBox4.Checked Then

            'Dati Stabile Organizzazione
            Riga = Riga & SpazioAvanti & "Dati Stabile Organizzazione" & vbCrLf
            Riga = Riga & SpazioAvanti & SpazioAvanti & "Indirizzo: " & TextBox28.Text & "," & TextBox29.Text & vbCrLf
            Riga = Riga & SpazioAvanti & SpazioAvanti & "CAP: " & TextBox30.Text & vbCrLf
            Riga = Riga & SpazioAvanti & SpazioAvanti & "Comune: " & TextBox31.Text & vbCrLf
            Riga = Riga & SpazioAvanti & SpazioAvanti & "Provincia: " & TextBox32.Text & vbCrLf
            Riga = Riga & SpazioAvanti & SpazioAvanti & "Nazione: " & TextBox33.Text & vbCrLf
        End If
        ' When CheckBox5 is ticked, the REA registration block is printed. The capital and
        ' member-count lines inside it depend on further check boxes.
        If CheckBox5.Checked Then

            'Iscrizione REA
            Riga = Riga & SpazioAvanti & "Dati Iscrizione REA" & vbCrLf
            Riga = Riga & SpazioAvanti & SpazioAvanti & "Provincia ufficio registro imprese: " & TextBox34.Text & vbCrLf
            Riga = Riga & SpazioAvanti & SpazioAvanti & "Numero di iscrizione: " & TextBox35.Text & vbCrLf
            ' The share capital is shown if any one of the three check boxes is ticked, but the
            ' number of members is shown only for CheckBox8.
            If CheckBox6.Checked Or CheckBox7.Checked Or CheckBox8.Checked Then
                Riga = Riga & SpazioAvanti & SpazioAvanti & "Capitale sociale: " & TextBox36.Text & vbCrLf
            End If
            If CheckBox8.Checked Then
                ' "SC" gets the single-member suffix. Any other value, including an empty one, is
                ' described as a multi-member company.
                If VARCombobox4 = "SC" Then
                    Carattere = " (socio unico)"
                Else
                    Carattere = " (società pluripersonale)"
                End If
                Riga = Riga & SpazioAvanti & SpazioAvanti & "Numero soci: " & VARCombobox4 & Carattere & vbCrLf
            End If
            ' Only "LN" reads as not in liquidation. Every other value, empty included, is printed
            ' as in liquidation.
            If VARCombobox5 = "LN" Then
                Carattere = " (non in liquidazione)"
            Else
                Carattere = " (in stato di liquidazione)"
            End If
            Riga = Riga & SpazioAvanti & SpazioAvanti & "Stato di liquidazione: " & VARCombobox5 & Carattere & vbCrLf

        End If
        ' These seat contacts sit outside the REA block, so they print whenever they have text,
        ' whatever the check boxes say.
        If Not TextBox37.Text = "" Then
            Riga = Riga & SpazioAvanti & "Contatto telefonico Sede: " & TextBox37.Text & vbCrLf
        End If
        If Not TextBox38.Text = "" Then
            Riga = Riga & SpazioAvanti & "Contatto fax Sede: " & TextBox38.Text & vbCrLf
        End If
        If Not TextBox39.Text = "" Then
            Riga = Riga & SpazioAvanti & "Contatto e-mail Sede: " & TextBox39.Text & vbCrLf
        End If
        If Not TextBox40.Text = "" Then
            Riga = Riga & SpazioAvanti & "Riferimento amministrazione: " & TextBox40.Text & vbCrLf
        End If
        Riga = Riga & vbCrLf


        ' The supplier's fiscal representative block appears only when CheckBox1 is ticked. It
        ' ends with its own blank line, so the customer section still starts on a separate
        ' paragraph.
        If CheckBox1.Checked Then
            Riga = Riga & "Dati del rappresentante fiscale" & vbCrLf

            'dati anagrafici
            Riga = Riga & SpazioAvanti & "Dati Anagrafici" & vbCrLf
            Riga = Riga & SpazioAvanti & SpazioAvanti & "Identificativo fiscale ai fini IVA: " & VARCombobox6 & TextBox43.Text & vbCrLf
            If Not TextBox44.Text = "" Then
                Riga = Riga & SpazioAvanti & SpazioAvanti & "Codice Fiscale: " & TextBox44.Text & vbCrLf
            End If
            If RadioButton3.Checked Then
                Riga = Riga & SpazioAvanti & SpazioAvanti & "Denominazione: " & TextBox45.Text & vbCrLf
            Else
                Riga = Riga & SpazioAvanti & SpazioAvanti & "Nome: " & TextBox46.Text & vbCrLf
                Riga = Riga & SpazioAvanti & SpazioAvanti & "Cognome: " & TextBox47.Text & vbCrLf
                If Not TextBox48.Text = "" Then
                    Riga = Riga & SpazioAvanti & SpazioAvanti & "Titolo: " & TextBox48.Text & vbCrLf
                End If
                If Not TextBox49.Text = "" Then
                    Riga = Riga & SpazioAvanti & SpazioAvanti & "codEORI: " & TextBox49.Text & vbCrLf
                End If
            End If

            Riga = Riga & vbCrLf
        End If


        ' The customer section is printed unconditionally. Its text boxes run in descending order,
        ' from TextBox56 down to TextBox50, so take care when remapping fields.
        Riga = Riga & "Dati del cessionario/committente" & vbCrLf
        'Dati Anagrafici
        Riga = Riga & SpazioAvanti & "Dati Anagrafici" & vbCrLf
        ' The VAT identifier is the VARCombobox7 country code followed directly by TextBox56, as
        ' in the supplier section.
        Riga = Riga & SpazioAvanti & SpazioAvanti & "Identificativo fiscale ai fini IVA: " & VARCombobox7 & TextBox56.Text & vbCrLf
        If Not TextBox55.Text = "" Then
            Riga = Riga & SpazioAvanti & SpazioAvanti & "Codice Fiscale: " & TextBox55.Text & vbCrLf
        End If
        ' RadioButton5 chooses between the company name and the personal name fields for the
        ' customer.
        If RadioButton5.Checked Then

            Riga = Riga & SpazioAvanti & SpazioAvanti & "Denominazione: " & TextBox54.Text & vbCrLf
        Else
            Riga = Riga & SpazioAvanti & SpazioAvanti & "Nome: " & TextBox53.Text & vbCrLf
            Riga = Riga & SpazioAvanti & SpazioAvanti & "Cognome: " & TextBox52.Text & vbCrLf
            If Not TextBox51.Text = "" Then
                Riga = Riga & SpazioAvanti & SpazioAvanti & "Titolo: " & TextBox51.Text & vbCrLf
            End If
            If Not TextBox50.Text = "" Then
                Riga = Riga & SpazioAvanti & SpazioAvanti & "codEORI: " & TextBox50.Text & vbCrLf
            End If
        End If


        'Dati della sede
        Riga = Riga & SpazioAvanti & "Dati della sede" & vbCrLf
        Riga = Riga & SpazioAvanti & SpazioAvanti & "Indirizzo: " & TextBox63.Text & "," & TextBox62.Text & vbCrLf
        Riga = Riga & SpazioAvanti & SpazioAvanti & "CAP: " & TextBox61.Text & vbCrLf
        Riga = Riga & SpazioAvanti & SpazioAvanti & "Comune: " & TextBox60.Text & vbCrLf
        ' As for the supplier, the province is printed only when the customer country is exactly
        ' "IT".
        If VARCombobox8 = "IT" Then
            Riga = Riga & SpazioAvanti & SpazioAvanti & "Provincia: " & TextBox59.Text & vbCrLf
        End If
        Riga = Riga & SpazioAvanti & SpazioAvanti & "Nazione: " & VARCombobox8 & vbCrLf
        Riga = Riga & vbCrLf

        'stabile organizzazione
        If CheckBox29.Checked Then
            ' The customer's establishment block depends on CheckBox29. It comes after the blank
            ' line that closes the customer's seat, so it looks detached from the customer
            ' heading.
            Riga = Riga & SpazioAvanti & "Dati dello Stabile Organizzativo" & vbCrLf
            Riga = Riga & SpazioAvanti & SpazioAvanti & "Indirizzo: " & TextBox215.Text & "," & TextBox214.Text & vbCrLf
            Riga = Riga & SpazioAvanti & SpazioAvanti & "CAP: " & TextBox213.Text & vbCrLf
            Riga = Riga & SpazioAvanti & SpazioAvanti & "Comune: " & TextBox212.Text & vbCrLf
            Riga = Riga & SpazioAvanti & SpazioAvanti & "Provincia: " & TextBox211.Text & vbCrLf
            Riga = Riga & SpazioAvanti & SpazioAvanti & "Nazione: " & TextBox210.Text & vbCrLf
        End If

        ' CheckBox30 adds the customer's fiscal representative. RadioButton13 chooses a company
        ' name over first and last name.
        If CheckBox30.Checked Then
            Riga = Riga & SpazioAvanti & "Dati del Rappresentante Fiscale" & vbCrLf
            Riga = Riga & SpazioAvanti & SpazioAvanti & "Paese: " & TextBox223.Text & vbCrLf
            Riga = Riga & SpazioAvanti & SpazioAvanti & "Codice: " & TextBox222.Text & vbCrLf
            If RadioButton13.Checked Then
                Riga = Riga & SpazioAvanti & SpazioAvanti & "Denominazione: " & TextBox220.Text & vbCrLf
            Else
                Riga = Riga & SpazioAvanti & SpazioAvanti & "Nome: " & TextBox219.Text & vbCrLf
                Riga = Riga & SpazioAvanti & SpazioAvanti & "Cognome: " & TextBox218.Text & vbCrLf
            End If
        End If


        'Dati del terzo intermediario
        If CheckBox3.Checked Then
            ' The intermediary block appears only when CheckBox3 is ticked. The issuing-party code
            ' from VARCombobox10 is printed at its end, at one indentation level.
            Riga = Riga & "Dati del terzo intermediario" & vbCrLf
            'dati anagrafici
            Riga = Riga & SpazioAvanti & "Dati Anagrafici" & vbCrLf
            Riga = Riga & SpazioAvanti & SpazioAvanti & "Identificativo fiscale ai fini IVA: " & VARCombobox9 & TextBox70.Text & vbCrLf
            If Not TextBox69.Text = "" Then
                Riga = Riga & SpazioAvanti & SpazioAvanti & "Codice Fiscale: " & TextBox69.Text & vbCrLf
            End If
            If RadioButton7.Checked Then
                Riga = Riga & SpazioAvanti & SpazioAvanti & "Denominazione: " & TextBox68.Text & vbCrLf
            Else
                Riga = Riga & SpazioAvanti & SpazioAvanti & "Nome: " & TextBox67.Text & vbCrLf
                Riga = Riga & SpazioAvanti & SpazioAvanti & "Cognome: " & TextBox66.Text & vbCrLf
                If Not TextBox65.Text = "" Then
                    Riga = Riga & SpazioAvanti & SpazioAvanti & "Titolo: " & TextBox65.Text & vbCrLf
                End If
                If Not TextBox64.Text = "" Then
                    Riga = Riga & SpazioAvanti & SpazioAvanti & "codEORI: " & TextBox64.Text & vbCrLf
                End If
            End If
            Riga = Riga & SpazioAvanti & "Soggetto emittente: " & VARCombobox10 & vbCrLf
            Riga = Riga & vbCrLf
        End If


        'FATTURE
        Dim k As Integer = 0
        ' l and l2 index the linked grids and the duplicate scan. k2 counts the VAT natures read
        ' in the zero-rate summary.
        Dim l, l2, k2 As Integer
        ' Each array records the identifiers already printed for the current invoice, at the row
        ' index where each was printed. Oa is reused for both orders and contracts.
        Dim Oa(), Cv(), Ri(), Fc() As String

        ' Each DataGridView1 row is one invoice. Every section from here to the end of the loop
        ' repeats for it, so Riga ends up holding all the invoices one after another.
        For y = 0 To DataGridView1.RowCount - 1
            k = 0
            ' The invoice code in column 1 is converted implicitly to Integer. It is the key
            ' matched against column 1 of every linked grid, and a cell that cannot be read as a
            ' number raises a conversion error here.
            k = DataGridView1.Item(1, y).Value 'codice fattura
            x = y

            'dati generali del documento
            Riga = Riga & "Dati generali del documento" & vbCrLf
            Riga = Riga & SpazioAvanti & "Tipologia documento: " & DataGridView1.Item(2, x).Value & vbCrLf
            Riga = Riga & SpazioAvanti & "Valuta importi: " & DataGridView1.Item(3, x).Value & vbCrLf
            ' The date mask is stripped, so an unset date prints as an empty value instead of
            ' AAAA-MM-GG.
            Riga = Riga & SpazioAvanti & "Data documento: " & DataGridView1.Item(4, x).Value.ToString.Replace("AAAA-MM-GG", "") & vbCrLf
            ' The year is the first four characters of the date cell in column 4, so that cell
            ' needs at least four characters. An empty or single-space suffix in column 6 gives
            ' number/year; for example, number 12 with suffix A gives 12/<year>/A.
            If DataGridView1.Item(6, x).Value = "" Or DataGridView1.Item(6, x).Value = " " Then
                Riga = Riga & SpazioAvanti & "Numero documento: " & DataGridView1.Item(5, x).Value & "/" & DataGridView1.Item(4, x).Value.ToString.Substring(0, 4) & vbCrLf
            Else
                Riga = Riga & SpazioAvanti & "Numero documento: " & DataGridView1.Item(5, x).Value & "/" & DataGridView1.Item(4, x).Value.ToString.Substring(0, 4) & "/" & DataGridView1.Item(6, x).Value & vbCrLf
            End If

            ' The withholding block is printed only when a withholding type is present in column
            ' 7. Amount, rate and reason are then printed even if they are empty.
            If Not DataGridView1.Item(7, x).Value = "" Then
                Riga = Riga & SpazioAvanti & "Ritenuta di acconto" & vbCrLf
                Riga = Riga & SpazioAvanti & SpazioAvanti & "Tipologia ritenuta: " & DataGridView1.Item(7, x).Value & vbCrLf
                Riga = Riga & SpazioAvanti & SpazioAvanti & "Importo ritenuta: " & DataGridView1.Item(8, x).Value & vbCrLf
                Riga = Riga & SpazioAvanti & SpazioAvanti & "Aliquota ritenuta: " & DataGridView1.Item(9, x).Value & vbCrLf
                Riga = Riga & SpazioAvanti & SpazioAvanti & "Causale ritenuta: " & DataGridView1.Item(10, x).Value & vbCrLf
            End If
            ' Stamp duty is shown only when column 11 holds an amount.
            If Not DataGridView1.Item(11, x).Value = "" Then
                Riga = Riga & SpazioAvanti & "Bollo" & vbCrLf
                Riga = Riga & SpazioAvanti & SpazioAvanti & "Importo bollo: " & DataGridView1.Item(11, x).Value & vbCrLf
            End If
            ' Every DataGridView5 row with this invoice code prints its own pension-fund heading,
            ' so two funds produce two separate blocks.
            For j = 0 To DataGridView5.RowCount - 1
                If DataGridView5.Item(1, j).Value = k Then

                    'Cassa previdenziale
                    Riga = Riga & SpazioAvanti & "Cassa Previdenziale" & vbCrLf
                    ' Carattere is cleared so that the fund type prints with no leftover suffix
                    ' from an earlier section.
                    Carattere = ""
                    Riga = Riga & SpazioAvanti & SpazioAvanti & "Tipologia: " & DataGridView5.Item(2, j).Value & Carattere & vbCrLf
                    Riga = Riga & SpazioAvanti & SpazioAvanti & "Importo: " & DataGridView5.Item(3, j).Value & vbCrLf
                    Riga = Riga & SpazioAvanti & SpazioAvanti & "Aliquota: " & DataGridView5.Item(4, j).Value & vbCrLf
                    ' These checks compare text, not numbers. Only the exact text "0.00" hides the
                    ' taxable line; "0" or "0,00" would still be printed.
                    If Not DataGridView5.Item(5, j).Value = "0.00" Then
                        Riga = Riga & SpazioAvanti & SpazioAvanti & "Imponibile: " & DataGridView5.Item(5, j).Value & vbCrLf
                    End If
                    Riga = Riga & SpazioAvanti & SpazioAvanti & "Aliquota IVA: " & DataGridView5.Item(6, j).Value & vbCrLf
                    ' The withholding marker is printed unless it is empty or "NO".
                    If DataGridView5.Item(7, j).Value <> "NO" And DataGridView5.Item(7, j).Value <> "" Then
                        Riga = Riga & SpazioAvanti & SpazioAvanti & "Ritenuta: " & DataGridView5.Item(7, j).Value & vbCrLf
                    End If
                    ' The nature code is relevant only for a zero VAT rate, so it is shown only
                    ' when column 6 reads exactly "0.00".
                    If DataGridView5.Item(6, j).Value = "0.00" Then
                        Riga = Riga & SpazioAvanti & SpazioAvanti & "Natura: " & DataGridView5.Item(8, j).Value & vbCrLf
                    End If
                    If Not DataGridView5.Item(9, j).Value = "" Then
                        Riga = Riga & SpazioAvanti & SpazioAvanti & "Riferimento Amministrazione: " & DataGridView5.Item(9, j).Value & vbCrLf
                    End If
                End If
            Next

            ' UNO makes the discount/markup heading appear once, however many matching rows
            ' follow.
            UNO = 0
            For j = 0 To DataGridView6.RowCount - 1
                If DataGridView6.Item(1, j).Value = k Then
                    If UNO = 0 Then
                        Riga = Riga & SpazioAvanti & "Sconto/Maggiorazione" & vbCrLf
                    End If


                    UNO = 1
                    'Sconto Maggiorazione
                    If DataGridView6.Item(2, j).Value = "SC" Then
                        Carattere = " (sconto)"
                    Else
                        Carattere = " (maggiorazione)"
                    End If
                    Riga = Riga & SpazioAvanti & SpazioAvanti & "Tipologia: " & DataGridView6.Item(2, j).Value & Carattere & vbCrLf
                    ' A percentage or amount equal to the text "0.00" is left out, so a row can
                    ' show only one of the two.
                    If Not DataGridView6.Item(3, j).Value = "0.00" Then
                        Riga = Riga & SpazioAvanti & SpazioAvanti & "Percentuale: " & DataGridView6.Item(3, j).Value & vbCrLf
                    End If
                    If Not DataGridView6.Item(4, j).Value = "0.00" Then
                        Riga = Riga & SpazioAvanti & SpazioAvanti & "Importo: " & DataGridView6.Item(4, j).Value & vbCrLf
                    End If
                End If
            Next

            ' UNO is now reused to record whether any of the four document-total lines below was
            ' printed.
            UNO = 0

            Riga = Riga & vbCrLf

            ' The total, rounding, reason and Art.73 lines are each optional. Each one that prints
            ' sets UNO.
            If Not DataGridView1.Item(12, x).Value = "0.00" Then
                Riga = Riga & SpazioAvanti & "Importo totale documento: " & DataGridView1.Item(12, x).Value & vbCrLf
                UNO = 1
            End If


            If Not DataGridView1.Item(13, x).Value = "0.00" Then
                Riga = Riga & SpazioAvanti & "Arrotondamento: " & DataGridView1.Item(13, x).Value & vbCrLf
                UNO = 1
            End If

            If Not DataGridView1.Item(14, x).Value = "" Then
                Riga = Riga & SpazioAvanti & "Causale: " & DataGridView1.Item(14, x).Value & vbCrLf
                UNO = 1
            End If

            If Not DataGridView1.Item(15, x).Value = "" Then
                Riga = Riga & SpazioAvanti & "Art.73" & vbCrLf
                UNO = 1
            End If
            ' A closing blank line is added only if at least one of the four lines above was
            ' printed, which avoids a double gap when all four are empty.
            If UNO = 1 Then

                Riga = Riga & vbCrLf
                UNO = 0
            End If

            'Dati degli ordini di acquisto
            If DataGridView7.RowCount > 0 Then
                ' ReDim with RowCount gives RowCount+1 slots, and all of them are cleared. The
                ' array is rebuilt for each invoice, so duplicate detection never carries over
                ' from one invoice to the next.
                ReDim Oa(DataGridView7.RowCount)
                For l = 0 To DataGridView7.RowCount - 1
                    Oa(l) = ""
                Next


                ' For each order row of this invoice, the inner loop scans every stored
                ' identifier. For example, if rows 0 and 2 both carry ORD1, row 0 prints and
                ' stores ORD1 in Oa(0), and row 2 finds it and is skipped.
                For l = 0 To DataGridView7.RowCount - 1
                    If DataGridView7.Item(1, l).Value = k Then
                        UNO = 0
                        For l2 = 0 To DataGridView7.RowCount - 1
                            If DataGridView7.Item(3, l).Value = Oa(l2) Then
                                UNO = 1
                            End If
                        Next
                        If UNO = 0 Then
                            Riga = Riga & SpazioAvanti & "Dati dell'Ordine di Acquisto" & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Identificativo ordine di acquisto: " & DataGridView7.Item(3, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Data Ordine Acquisto: " & DataGridView7.Item(4, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Num Item Ordine Acquisto: " & DataGridView7.Item(5, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Cod. CUP Ordine Acquisto: " & DataGridView7.Item(6, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Cod. CIG Ordine Acquisto: " & DataGridView7.Item(7, l).Value & vbCrLf
                            Riga = Riga & vbCrLf
                            ' The identifier is stored at the printing row's own index, which is
                            ' always inside the array because the array has one slot per grid row.
                            Oa(l) = DataGridView7.Item(3, l).Value
                        End If
                        UNO = 0
                    End If
                Next
            End If

            'Dati dei Contratti
            If DataGridView8.RowCount > 0 Then
                ' Oa is re-dimensioned and cleared before the contracts are processed, so order
                ' identifiers never suppress a contract with the same identifier.
                ReDim Oa(DataGridView8.RowCount)
                For l = 0 To DataGridView8.RowCount - 1
                    Oa(l) = ""
                Next


                ' The contract rows use the same print-once-per-identifier scan as the orders,
                ' keyed on column 3.
                For l = 0 To DataGridView8.RowCount - 1
                    If DataGridView8.Item(1, l).Value = k Then
                        UNO = 0
                        For l2 = 0 To DataGridView8.RowCount - 1
                            If DataGridView8.Item(3, l).Value = Oa(l2) Then
                                UNO = 1
                            End If
                        Next
                        If UNO = 0 Then
                            Riga = Riga & SpazioAvanti & "Dati del Contratto" & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Identificativo Contratto: " & DataGridView8.Item(3, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Data Contratto: " & DataGridView8.Item(4, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Num Item Contratto: " & DataGridView8.Item(5, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Cod. CUP Contratto: " & DataGridView8.Item(6, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Cod. CIG Contratto: " & DataGridView8.Item(7, l).Value & vbCrLf
                            Riga = Riga & vbCrLf
                            Oa(l) = DataGridView8.Item(3, l).Value
                        End If
                        UNO = 0

                    End If
                Next
            End If

            'Dati della Convenzione
            If DataGridView9.RowCount > 0 Then
                ' Agreements get their own array, Cv, sized and cleared the same way as for
                ' orders.
                ReDim Cv(DataGridView9.RowCount)
                For l = 0 To DataGridView9.RowCount - 1
                    Cv(l) = ""
                Next


                For l = 0 To DataGridView9.RowCount - 1
                    If DataGridView9.Item(1, l).Value = k Then
                        UNO = 0
                        For l2 = 0 To DataGridView9.RowCount - 1
                            If DataGridView9.Item(3, l).Value = Cv(l2) Then
                                UNO = 1
                            End If
                        Next
                        If UNO = 0 Then

                            Riga = Riga & SpazioAvanti & "Dati della Convenzione" & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Identificativo Convenzione: " & DataGridView9.Item(3, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Data Convenzione: " & DataGridView9.Item(4, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Num Item Convenzione: " & DataGridView9.Item(5, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Cod. CUP Convenzione: " & DataGridView9.Item(6, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Cod. CIG Convenzione: " & DataGridView9.Item(7, l).Value & vbCrLf
                            Riga = Riga & vbCrLf
                            Cv(l) = DataGridView9.Item(3, l).Value
                        End If
                        UNO = 0
                    End If
                Next
            End If

            'Dati della Ricezione
            If DataGridView10.RowCount > 0 Then
                ' Receipts use Ri with the same duplicate scan on column 3.
                ReDim Ri(DataGridView10.RowCount)
                For l = 0 To DataGridView10.RowCount - 1
                    Ri(l) = ""
                Next


                For l = 0 To DataGridView10.RowCount - 1
                    If DataGridView10.Item(1, l).Value = k Then
                        UNO = 0
                        For l2 = 0 To DataGridView10.RowCount - 1
                            If DataGridView10.Item(3, l).Value = Ri(l2) Then
                                UNO = 1
                            End If
                        Next
                        If UNO = 0 Then

                            Riga = Riga & SpazioAvanti & "Dati della Ricezione" & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Identificativo Ricezione: " & DataGridView10.Item(3, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Data Ricezione: " & DataGridView10.Item(4, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Num Item Ricezione: " & DataGridView10.Item(5, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Cod. CUP Ricezione: " & DataGridView10.Item(6, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Cod. CIG Ricezione: " & DataGridView10.Item(7, l).Value & vbCrLf
                            Riga = Riga & vbCrLf
                            Ri(l) = DataGridView10.Item(3, l).Value
                        End If
                        UNO = 0
                    End If
                Next
            End If

            'Dati della Fattura Collegata
            If DataGridView11.RowCount > 0 Then
                ' Linked invoices use Fc with the same duplicate scan on column 3.
                ReDim Fc(DataGridView11.RowCount)
                For l = 0 To DataGridView11.RowCount - 1
                    Fc(l) = ""
                Next


                For l = 0 To DataGridView11.RowCount - 1
                    If DataGridView11.Item(1, l).Value = k Then
                        UNO = 0
                        For l2 = 0 To DataGridView11.RowCount - 1
                            If DataGridView11.Item(3, l).Value = Fc(l2) Then
                                UNO = 1
                            End If
                        Next
                        If UNO = 0 Then
                            ' This heading is followed by an extra blank line, unlike the other
                            ' reference sections.
                            Riga = Riga & SpazioAvanti & "Dati della Fattura Collegata" & vbCrLf & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Identificativo Fattura Collegata: " & DataGridView11.Item(3, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Data Fattura Collegata: " & DataGridView11.Item(4, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Num Item Fattura Collegata: " & DataGridView11.Item(5, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Cod. CUP Fattura Collegata: " & DataGridView11.Item(6, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Cod. CIG Fattura Collegata: " & DataGridView11.Item(7, l).Value & vbCrLf
                            Riga = Riga & vbCrLf
                            Fc(l) = DataGridView11.Item(3, l).Value
                        End If
                        UNO = 0
                    End If
                Next
            End If
            ' UNO is cleared after the reference sections so that the SAL heading logic starts
            ' fresh.
            UNO = 0

            'Dati SAL
            If DataGridView12.RowCount > 0 Then
                ' The SAL heading is printed once per invoice. Each matching phase reference then
                ' prints on its own, followed by a blank line.
                For l = 0 To DataGridView12.RowCount - 1
                    If DataGridView12.Item(1, l).Value = k Then
                        If UNO = 0 Then
                            'Dati SAL
                            Riga = Riga & SpazioAvanti & "Dati SAL" & vbCrLf
                            UNO = 1
                        End If
                        Riga = Riga & SpazioAvanti & SpazioAvanti & "Riferimento Fase: " & DataGridView12.Item(2, l).Value & vbCrLf
                        Riga = Riga & vbCrLf
                    End If
                Next
            End If
            UNO = 0

            UNO = 0
            'Dati DDT
            If DataGridView13.RowCount > 0 Then
                ' The DDT heading is printed once per invoice. Each transport document adds its
                ' number, date and line reference.
                For l = 0 To DataGridView13.RowCount - 1
                    If DataGridView13.Item(1, l).Value = k Then
                        If UNO = 0 Then
                            'Dati DDT
                            Riga = Riga & SpazioAvanti & "Dati DDT" & vbCrLf
                            UNO = 1
                        End If
                        Riga = Riga & SpazioAvanti & SpazioAvanti & "Numero DDT: " & DataGridView13.Item(3, l).Value & vbCrLf
                        Riga = Riga & SpazioAvanti & SpazioAvanti & "Data DDT: " & DataGridView13.Item(4, l).Value & vbCrLf
                        Riga = Riga & SpazioAvanti & SpazioAvanti & "Riferimento Numero Linea: " & DataGridView13.Item(5, l).Value & vbCrLf
                        Riga = Riga & vbCrLf
                    End If
                Next
            End If
            UNO = 0

            UNO = 0
            'Dati Trasporto
            If DataGridView14.RowCount > 0 Then
                ' The carrier heading is printed once per invoice. Every matching carrier row
                ' prints its identifiers and the optional shipment fields.
                For l = 0 To DataGridView14.RowCount - 1
                    If DataGridView14.Item(1, l).Value = k Then
                        If UNO = 0 Then
                            'Dati Trasporto (Vettore)
                            Riga = Riga & SpazioAvanti & "Dati Trasporto (Vettore)" & vbCrLf
                            UNO = 1
                        End If

                        Riga = Riga & SpazioAvanti & SpazioAvanti & "ID Paese: " & DataGridView14.Item(3, l).Value & vbCrLf
                        Riga = Riga & SpazioAvanti & SpazioAvanti & "ID Codice: " & DataGridView14.Item(4, l).Value & vbCrLf
                        If Not DataGridView14.Item(5, l).Value = "" Then
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Codice Fiscale: " & DataGridView14.Item(5, l).Value & vbCrLf
                        End If
                        ' A non-empty company name in column 6 replaces the first-name and
                        ' last-name lines.
                        If Not DataGridView14.Item(6, l).Value = "" Then
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Denominazione: " & DataGridView14.Item(6, l).Value & vbCrLf
                        Else
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Nome: " & DataGridView14.Item(7, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Cognome: " & DataGridView14.Item(8, l).Value & vbCrLf
                        End If
                        If Not DataGridView14.Item(9, l).Value = "" Then
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Tiotolo: " & DataGridView14.Item(9, l).Value & vbCrLf
                        End If
                        If Not DataGridView14.Item(10, l).Value = "" Then
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Codice EORI: " & DataGridView14.Item(10, l).Value & vbCrLf
                        End If
                        If Not DataGridView14.Item(11, l).Value = "" Then
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Numero licenza guida: " & DataGridView14.Item(11, l).Value & vbCrLf
                        End If

                        If Not DataGridView14.Item(12, l).Value = "" Then
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Mezzo di trasporto: " & DataGridView14.Item(12, l).Value & vbCrLf
                        End If
                        If Not DataGridView14.Item(13, l).Value = "" Then
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Causale Trasporto: " & DataGridView14.Item(13, l).Value & vbCrLf
                        End If
                        If Not DataGridView14.Item(14, l).Value = "" Then
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Numero Colli: " & DataGridView14.Item(14, l).Value & vbCrLf
                        End If
                        If Not DataGridView14.Item(15, l).Value = "" Then
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Descrizione: " & DataGridView14.Item(15, l).Value & vbCrLf
                        End If
                        If Not DataGridView14.Item(16, l).Value = "" Then
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Peso unità di misura: " & DataGridView14.Item(16, l).Value & vbCrLf
                        End If
                        If Not DataGridView14.Item(17, l).Value = "" Then
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Peso lordo: " & DataGridView14.Item(17, l).Value & vbCrLf
                        End If
                        If Not DataGridView14.Item(18, l).Value = "" Then
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Peso netto: " & DataGridView14.Item(18, l).Value & vbCrLf
                        End If
                        If Not DataGridView14.Item(19, l).Value = "" Then
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Data e ora ritiro: " & DataGridView14.Item(19, l).Value & vbCrLf
                        End If
                        If Not DataGridView14.Item(20, l).Value = "" Then
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Data inizio trasporto: " & DataGridView14.Item(20, l).Value & vbCrLf
                        End If
                        ' The delivery-terms code in column 21 gates the whole return-address
                        ' group in columns 22 to 27. Those lines then print even if they are
                        ' empty.
                        If Not DataGridView14.Item(21, l).Value = "" Then
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Tipo Resa: " & DataGridView14.Item(21, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Indirizzo: " & DataGridView14.Item(22, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Numero Civico: " & DataGridView14.Item(23, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "CAP: " & DataGridView14.Item(24, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Comune: " & DataGridView14.Item(25, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Provincia: " & DataGridView14.Item(26, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Nazione: " & DataGridView14.Item(27, l).Value & vbCrLf
                        End If
                        If Not DataGridView14.Item(28, l).Value = "" Then
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Data e ora consegna: " & DataGridView14.Item(28, l).Value & vbCrLf
                        End If

                        Riga = Riga & vbCrLf
                    End If
                Next
            End If
            UNO = 0

            'Fattura Principale
            If DataGridView15.RowCount > 0 Then
                ' Only the first DataGridView15 row matching the invoice is printed, because Exit
                ' For stops the scan.
                For l = 0 To DataGridView15.RowCount - 1
                    If DataGridView15.Item(1, l).Value = k Then
                        Riga = Riga & SpazioAvanti & "Fattura Principale" & vbCrLf
                        Riga = Riga & SpazioAvanti & SpazioAvanti & "Numero Fattura Principale: " & DataGridView15.Item(2, l).Value & vbCrLf
                        Riga = Riga & SpazioAvanti & SpazioAvanti & "Data Fattura Principale: " & DataGridView15.Item(3, l).Value & vbCrLf
                        Riga = Riga & vbCrLf
                        Exit For
                    End If
                Next
            End If

            'DatiBeniServizi       Dettaglio Linee
            Dim IntestazioneLinee As Integer = 0
            ' Detail lines are linked to their article codes, discounts and management data in the
            ' other grids by the invoice code and the line number in column 3.
            For j = 0 To DataGridView2.RowCount - 1
                If DataGridView2.Item(1, j).Value = k Then
                    If IntestazioneLinee = 0 Then
                        Riga = Riga & "Dati relativi alle linee di dettaglio della fornitura" & vbCrLf
                        IntestazioneLinee = 1
                    End If

                    Riga = Riga & SpazioAvanti & "Nr. Linea: " & DataGridView2.Item(3, j).Value & vbCrLf
                    Riga = Riga & SpazioAvanti & SpazioAvanti & "Descrizione bene/servizio: " & DataGridView2.Item(5, j).Value & vbCrLf

                    For l = 0 To DataGridView3.RowCount - 1
                        ' An article code belongs to a line only when both the invoice code and
                        ' the line number match.
                        If DataGridView3.Item(1, l).Value = k And DataGridView3.Item(2, l).Value = DataGridView2.Item(3, j).Value Then
                            'Codice Articolo
                            Riga = Riga & SpazioAvanti & SpazioAvanti & "Codice articolo" & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & SpazioAvanti & "Tipologia codice articolo: " & DataGridView3.Item(3, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & SpazioAvanti & "Valore codice articolo: " & DataGridView3.Item(4, l).Value & vbCrLf

                        End If
                    Next

                    ' Quantity and unit of measure are printed together, and only when the
                    ' quantity text is not "0.00".
                    If Not DataGridView2.Item(6, j).Value = "0.00" Then
                        Riga = Riga & SpazioAvanti & SpazioAvanti & "Quantità: " & DataGridView2.Item(6, j).Value & vbCrLf
                        Riga = Riga & SpazioAvanti & SpazioAvanti & "Unità di misura: " & DataGridView2.Item(7, j).Value & vbCrLf
                    End If
                    ' The start and end of the reference period are hidden while they still hold
                    ' the AAAA-MM-GG mask.
                    If Not DataGridView2.Item(8, j).Value = "AAAA-MM-GG" Then
                        Riga = Riga & SpazioAvanti & SpazioAvanti & "Data inizio periodo di riferimento: " & DataGridView2.Item(8, j).Value & vbCrLf
                    End If
                    If Not DataGridView2.Item(9, j).Value = "AAAA-MM-GG" Then
                        Riga = Riga & SpazioAvanti & SpazioAvanti & "Data fine periodo di riferimento: " & DataGridView2.Item(9, j).Value & vbCrLf
                    End If
                    Riga = Riga & SpazioAvanti & SpazioAvanti & "Valore Unitario: " & DataGridView2.Item(10, j).Value & vbCrLf


                    'riepilogo sconti e Arrotondamenti e altri dati
                    UNO = 0
                    ' The running line total starts from column 11, with dots turned into commas
                    ' so that the numeric conversions below read decimals under a culture whose
                    ' decimal separator is a comma.
                    ValoreTemp = DataGridView2.Item(11, j).Value.ToString.Replace(".", ",")
                    For l = 0 To DataGridView16.RowCount - 1
                        ' Every discount or markup row for this line adjusts the total, and the "*
                        ' 1" forces the cell text into a number. For example, 100.00 with an SC
                        ' row of 10.00 gives 100,00 minus 10,00, which is 90.
                        If DataGridView16.Item(1, l).Value = k And DataGridView16.Item(2, l).Value = DataGridView2.Item(3, j).Value Then
                            If UNO = 0 Then
                                Riga = Riga & SpazioAvanti & SpazioAvanti & "Sconto/Maggiorazione" & vbCrLf
                                UNO = 1
                            End If

                            Riga = Riga & SpazioAvanti & SpazioAvanti & SpazioAvanti & "Tipo: " & DataGridView16.Item(3, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & SpazioAvanti & "Percentuale(%): " & DataGridView16.Item(4, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & SpazioAvanti & SpazioAvanti & "Importo: " & DataGridView16.Item(5, l).Value & vbCrLf
                            If DataGridView16.Item(3, l).Value = "SC" Then
                                ValoreTemp = ValoreTemp.ToString.Replace(".", ",") - (DataGridView16.Item(5, l).Value.ToString.Replace(".", ",") * 1)
                            Else
                                ValoreTemp = ValoreTemp.ToString.Replace(".", ",") + (DataGridView16.Item(5, l).Value.ToString.Replace(".", ",") * 1)
                            End If

                            Riga = Riga & vbCrLf
                        End If
                    Next
                    UNO = 0
                    ValoreTemp = ValoreTemp
                    ' The adjusted total is printed after formatting by NumeroConDecimali, so it
                    ' can differ from the price stored in column 11.
                    Riga = Riga & SpazioAvanti & SpazioAvanti & "Valore totale: " & NumeroConDecimali(ValoreTemp.ToString) & vbCrLf
                    Riga = Riga & SpazioAvanti & SpazioAvanti & "IVA (%): " & DataGridView2.Item(12, j).Value & vbCrLf

                    ' The nature code for the line is printed only when the VAT rate text is
                    ' exactly "0.00".
                    If DataGridView2.Item(12, j).Value = "0.00" Then
                        Riga = Riga & SpazioAvanti & SpazioAvanti & "Natura : " & DataGridView2.Item(14, j).Value & vbCrLf
                    End If

                    If Not DataGridView2.Item(13, j).Value = "" Then
                        Riga = Riga & SpazioAvanti & SpazioAvanti & "Ritenuta : " & DataGridView2.Item(13, j).Value & vbCrLf
                    End If

                    If Not DataGridView2.Item(15, j).Value = "" Then
                        Riga = Riga & SpazioAvanti & SpazioAvanti & "Riferimento Amministrazione: " & DataGridView2.Item(15, j).Value & vbCrLf
                    End If
                End If

                ' This code sits outside the If on k, so the blank line and the loop below run for
                ' every DataGridView2 row. The management-data loop still filters its own rows by
                ' invoice and line.
                Riga = Riga & vbCrLf
                'Altri Dati Gestionali
                If DataGridView18.RowCount > 0 Then
                    UNO = 0
                    For l = 0 To DataGridView18.RowCount - 1
                        ' Management data is attached to a line by both the invoice code and the
                        ' line number, with its heading printed once per line.
                        If DataGridView18.Item(1, l).Value = k And DataGridView18.Item(2, l).Value = DataGridView2.Item(3, j).Value Then
                            If UNO = 0 Then
                                Riga = Riga & SpazioAvanti & SpazioAvanti & "Altri Dati Gestionali" & vbCrLf
                                UNO = 1
                            End If

                            Riga = Riga & SpazioAvanti & SpazioAvanti & SpazioAvanti & "Tipo Dato: " & DataGridView18.Item(3, l).Value & vbCrLf

                            If Not DataGridView18.Item(4, l).Value = "" Then
                                Riga = Riga & SpazioAvanti & SpazioAvanti & SpazioAvanti & "Riferimento Testo: " & DataGridView18.Item(4, l).Value & vbCrLf
                            End If
                            ' The text "0.00" hides the numeric reference, and the mask hides the
                            ' date reference.
                            If Not DataGridView18.Item(5, l).Value = "0.00" Then
                                Riga = Riga & SpazioAvanti & SpazioAvanti & SpazioAvanti & "Riferimento Numero: " & DataGridView18.Item(5, l).Value & vbCrLf
                            End If
                            If Not DataGridView18.Item(6, l).Value = "AAAA-MM-GG" Then
                                Riga = Riga & SpazioAvanti & SpazioAvanti & SpazioAvanti & "Riferimento Data: " & DataGridView18.Item(6, l).Value & vbCrLf
                            End If

                        End If
                    Next
                End If
                UNO = 0
            Next

            'Riepilogo per Aliquota IVA e Natura
            Riga = Riga & vbCrLf
            ' i2 and AliquotaCassa carry the pension-fund amount and its VAT rate into the
            ' summary, where the amount is added to the matching rate. Both start at 0 for each
            ' invoice.
            Dim i2 As Double = 0
            Dim AliquotaCassa As Double = 0
            ' The VAT summary is built only when the detail grid has rows, and it uses the Access
            ' table as a scratch area for grouping and summing.
            If DataGridView2.RowCount > 0 Then


                ' The connection is opened only if it is closed. It is closed again after the
                ' summary, so each invoice opens and closes it once.
                If (objConnectionFTPA.State = ConnectionState.Closed) Then
                    objConnectionFTPA.Open()
                End If

                'variabili di processo per datiriepilogo
                Dim ID_Riepilogo As Integer
                Dim SecondoCaso As Integer
                Dim ImportoSconto, ImportoPrincipale, ImportoIVA As Double
                Dim Comando As Object
                Dim ADP, ADP2 As OleDbDataAdapter
                Dim ADR, ADR2b, ADR2m, ADR2a, ADR2, ADR2a1, ADR2b3, ADR2a3, ADR2a32, ADR2a033 As OleDbDataReader
                Dim NumAliquote, ConteggioDB0, ConteggioDbNO As Integer
                Dim DBImponibile, DBIVA As String

                ' The scratch table is emptied first, so the counts and sums below cover only the
                ' current invoice's lines.
                Comando = "DELETE * FROM DatiRiepilogoLinee"
                Dim ADO_Comando = New OleDbCommand(Comando, objConnectionFTPA)
                ADP = ADO_Comando.ExecuteScalar()

                ' For each line of this invoice, the taxable amount starts from column 20 and is
                ' adjusted by its discounts and markups. SecondoCaso records whether any
                ' adjustment happened, so that the amounts are recomputed rather than copied.
                For j = 0 To DataGridView2.RowCount - 1
                    SecondoCaso = 0

                    If DataGridView2.Item(1, j).Value = k Then
                        ImportoSconto = 0
                        ' Turning dots into commas before CDbl makes the amount read as a decimal
                        ' under a comma-decimal culture.
                        ImportoPrincipale = CDbl(DataGridView2.Item(20, j).Value.ToString.Replace(".", ","))
                        ImportoIVA = 0
                        For l = 0 To DataGridView16.RowCount - 1
                            If DataGridView2.Item(1, j).Value = DataGridView16.Item(1, l).Value And DataGridView2.Item(3, j).Value = DataGridView16.Item(2, l).Value Then
                                ImportoSconto = CDbl(DataGridView16.Item(5, l).Value.ToString.Replace(".", ","))
                                ' SC subtracts and any other type adds. For example, 200.00 with
                                ' an SC row of 20.00 leaves 180.
                                If DataGridView16.Item(3, l).Value = "SC" Then
                                    SecondoCaso = 1
                                    ImportoPrincipale = ImportoPrincipale - ImportoSconto
                                Else
                                    'Maggiorazione
                                    SecondoCaso = 2
                                    ImportoPrincipale = ImportoPrincipale + ImportoSconto
                                End If
                            End If
                        Next

                        ' If the invoice has more than one fund row, the last matching row wins.
                        ' Val ignores the culture and stops at the first non-numeric character, so
                        ' 22.00 reads as 22.
                        For l = 0 To DataGridView5.RowCount - 1
                            If DataGridView2.Item(1, j).Value = DataGridView5.Item(1, l).Value Then
                                ' The implicit conversion follows the current culture. Under a
                                ' comma-decimal culture the text 50.00 reads as 5000, and the
                                ' division by 100 below brings it back to 50.
                                i2 = DataGridView5.Item(3, l).Value
                                AliquotaCassa = Val(DataGridView5.Item(6, l).Value.ToString)
                            End If
                        Next

                        ' When the invoice has fund rows, i2 is reloaded before every division, so
                        ' the amount ends up divided once. Without fund rows, i2 stays 0.
                        i2 = i2 / 100
                        ' One row is inserted per line. The column list fixes the order in which
                        ' the values below must be appended.
                        Comando = "INSERT INTO DatiRiepilogoLinee (ID_Riga,ID_Fattura,NumLinea,IVA,Natura,SpeseAccessorie,Arrotondamento,Imponibile,Imposta,EsigibilitaIVA,RifNormativa) VALUES "

                        'inserimento dati di riepilogo
                        If SecondoCaso <> 0 Then
                            ' The recomputed amount has its culture comma turned back into a dot,
                            ' so it can be written unquoted as an SQL number.
                            DBImponibile = NumeroConDecimali(ImportoPrincipale.ToString.Replace(",", "."))
                            ' The tax is the adjusted taxable amount divided by 100 and multiplied
                            ' by the rate in column 12. For example, 180 at 22 gives 39.6 before
                            ' formatting.
                            ImportoIVA = (ImportoPrincipale / 100) * CDbl(DataGridView2.Item(12, j).Value.ToString.Replace(".", ","))
                            DBIVA = NumeroConDecimali(ImportoIVA.ToString.Replace(",", "."))
                            ' Column map: 0 ID_Riga, 1 ID_Fattura, 3 NumLinea, 16 IVA, 17 Natura,
                            ' 18 SpeseAccessorie, 19 Arrotondamento, 22 EsigibilitaIVA, 23
                            ' RifNormativa. Text fields double their single quotes for the Access
                            ' literal. Numeric columns, the two amounts too, go in unquoted, so they
                            ' must render as SQL numbers (a quoted '100.00' would be read as the
                            ' Italian 10000).
                            Comando = Comando & "(" & DataGridView2.Item(0, j).Value & "," & DataGridView2.Item(1, j).Value & "," & DataGridView2.Item(3, j).Value & "," & DataGridView2.Item(16, j).Value & "," & "'" & DataGridView2.Item(17, j).Value.ToString.Replace("'", "''") & "'," & DataGridView2.Item(18, j).Value & "," & DataGridView2.Item(19, j).Value & "," & DBImponibile & "," & DBIVA & "," & "'" & DataGridView2.Item(22, j).Value.ToString.Replace("'", "''") & "'" & "," & "'" & DataGridView2.Item(23, j).Value.ToString.Replace("'", "''") & "'" & ")"
                        Else
                            ' With no discount or markup, the taxable amount and tax are copied
                            ' straight from columns 20 and 21, so those cells must already be
                            ' SQL-ready numbers.
                            Comando = Comando & "(" & DataGridView2.Item(0, j).Value & "," & DataGridView2.Item(1, j).Value & "," & DataGridView2.Item(3, j).Value & "," & DataGridView2.Item(16, j).Value & "," & "'" & DataGridView2.Item(17, j).Value.ToString.Replace("'", "''") & "'" & "," & DataGridView2.Item(18, j).Value & "," & DataGridView2.Item(19, j).Value & "," & DataGridView2.Item(20, j).Value & "," & DataGridView2.Item(21, j).Value & "," & "'" & DataGridView2.Item(22, j).Value.ToString.Replace("'", "''") & "'" & "," & "'" & DataGridView2.Item(23, j).Value.ToString.Replace("'", "''") & "'" & ")"

                        End If

                        ' Each line runs as a separate INSERT command against the same connection.
                        Dim ADO_Comando2 = New OleDbCommand(Comando, objConnectionFTPA)
                        ADP2 = ADO_Comando2.ExecuteScalar()

                        SecondoCaso = 0

                    End If
                Next


                ' This counts the rows just inserted. When the invoice has no detail lines, the
                ' count is 0 and the summary heading is skipped.
                Comando = "SELECT count(*) FROM DatiRiepilogoLinee"
                Dim ADO_Comando1 = New OleDbCommand(Comando, objConnectionFTPA)
                ADR = ADO_Comando1.ExecuteReader()
                ADR.Read()
                ID_Riepilogo = ADR.Item(0)
                ADR.Close()


                If ID_Riepilogo > 0 Then
                    Riga = Riga & "Dati di riepilogo per aliquota IVA e natura" & vbCrLf
                    ' The number of distinct rates sets how many times the rate reader below is
                    ' advanced.
                    Comando = "SELECT count(*) FROM (Select distinct(IVA) FROM DatiRiepilogoLinee)"
                    Dim ADO_Comando221a2 = New OleDbCommand(Comando, objConnectionFTPA)
                    ADR2b = ADO_Comando221a2.ExecuteReader()
                    ADR2b.Read()
                    NumAliquote = ADR2b.Item(0)
                    ADR2b.Close()

                    ' ConteggioDB0 counts the zero-rate lines. It decides whether the zero-rate
                    ' entry is broken down by nature.
                    Comando = "SELECT count(*) FROM DatiRiepilogoLinee WHERE IVA=0"
                    Dim ADO_Comando2m = New OleDbCommand(Comando, objConnectionFTPA)
                    ADR2m = ADO_Comando2m.ExecuteReader()
                    ADR2m.Read()
                    ConteggioDB0 = ADR2m.Item(0)
                    ADR2m.Close()

                    ' The reader returns one row per distinct rate. The loop calls Read once per
                    ' counted rate and closes the reader after the last one.
                    Comando = "SELECT distinct(IVA) FROM DatiRiepilogoLinee"
                    Dim ADO_Comando2521a2 = New OleDbCommand(Comando, objConnectionFTPA)
                    ADR2a = ADO_Comando2521a2.ExecuteReader()
                    For j = 0 To NumAliquote - 1
                        ADR2a.Read()
                        ' A nonzero rate gets one summary block built from parameterized sums. A
                        ' zero rate is instead split into one block per nature.
                        If Not ADR2a.Item(0) = 0 Then
                            Comando = "SELECT SUM(SpeseAccessorie),SUM(Arrotondamento),SUM(Imponibile),SUM(Imposta) FROM DatiRiepilogoLinee WHERE IVA=?"
                            Dim ADO_Comando262 = New OleDbCommand(Comando, objConnectionFTPA)
                            ADO_Comando262.Parameters.AddWithValue("@IVA", ADR2a.Item(0))
                            ADR2 = ADO_Comando262.ExecuteReader()
                            ADR2.Read()
                            Riga = Riga & SpazioAvanti & "Aliquota IVA (%): " & NumeroConDecimali(ADR2a.Item(0)) & vbCrLf
                            If Not NumeroConDecimali(ADR2.Item(0)) = "0.00" Then
                                Riga = Riga & SpazioAvanti & "Spese accessorie: " & NumeroConDecimali(ADR2.Item(0)) & vbCrLf
                            End If
                            If Not NumeroConDecimali(ADR2.Item(1)) = "0.00" Then
                                Riga = Riga & SpazioAvanti & "Arrotondamento: " & NumeroConDecimali(ADR2.Item(1)) & vbCrLf
                            End If
                            Dim i2Aliquota As Double = 0
                            ' The fund amount is added only to the rate equal to the fund's VAT
                            ' rate. For example, at 22 with taxable 180 and a fund of 50, the
                            ' taxable is 230 and the tax is 230/100*22, which is 50.6.
                            If CDbl(ADR2a.Item(0)) = AliquotaCassa Then
                                i2Aliquota = i2
                            End If
                            Riga = Riga & SpazioAvanti & "Totale imponibile/importo: " & NumeroConDecimali(ADR2.Item(2) + i2Aliquota) & vbCrLf
                            ' This tax is recomputed from the taxable total and the rate, rather
                            ' than taken from SUM(Imposta).
                            Riga = Riga & SpazioAvanti & "Totale imposta: " & NumeroConDecimali(((ADR2.Item(2) + i2Aliquota) / 100) * ADR2a.Item(0)) & vbCrLf

                            Comando = "SELECT EsigibilitaIVA,RifNormativa FROM DatiRiepilogoLinee WHERE IVA=?"
                            Dim ADO_Comando26a22 = New OleDbCommand(Comando, objConnectionFTPA)
                            ADO_Comando26a22.Parameters.AddWithValue("@IVA", ADR2a.Item(0))
                            ADR2a1 = ADO_Comando26a22.ExecuteReader()
                            ADR2a1.Read()
                            ' Only the first line with this rate supplies the VAT chargeability
                            ' and legal reference. The codes I, D and S get a descriptive suffix.
                            If Not ADR2a1.Item(0) = "" Then
                                If ADR2a1.Item(0) = "I" Then
                                    Carattere = " (esigibilità immediata)"
                                End If
                                If ADR2a1.Item(0) = "D" Then
                                    Carattere = " (esigibilità differita)"
                                End If
                                If ADR2a1.Item(0) = "S" Then
                                    Carattere = " (scissione dei pagamenti)"
                                End If
                                Riga = Riga & SpazioAvanti & "Esigibilità IVA: " & ADR2a1.Item(0) & Carattere & vbCrLf
                            End If
                            If Not ADR2a1.Item(1) = "" Then
                                Riga = Riga & SpazioAvanti & "Riferimento normativo: " & ADR2a1.Item(1) & vbCrLf
                            End If
                            ADR2a1.Close()
                            Riga = Riga & vbCrLf
                            ADR2.Close()
                        Else
                            If ConteggioDB0 > 0 Then
                                ' The number of distinct natures among the zero-rate lines bounds
                                ' the reads of the nature reader below.
                                Comando = "SELECT count(*) FROM (Select distinct(Natura) FROM DatiRiepilogoLinee WHERE IVA=0)"
                                Dim ADO_Comando221a3 = New OleDbCommand(Comando, objConnectionFTPA)
                                ADR2b3 = ADO_Comando221a3.ExecuteReader()
                                ADR2b3.Read()
                                ConteggioDbNO = ADR2b3.Item(0)
                                ADR2b3.Close()

                                Comando = "SELECT distinct(Natura) FROM DatiRiepilogoLinee WHERE IVA=0"
                                Dim ADO_Comando252a3 = New OleDbCommand(Comando, objConnectionFTPA)
                                ADR2a3 = ADO_Comando252a3.ExecuteReader()

                                For k2 = 0 To ConteggioDbNO - 1
                                    ADR2a3.Read()
                                    ' The nature text goes into the SQL literal with its single
                                    ' quotes doubled, so a value containing an apostrophe still
                                    ' forms a valid string.
                                    Comando = "SELECT SUM(SpeseAccessorie),SUM(Arrotondamento),SUM(Imponibile),SUM(Imposta) FROM DatiRiepilogoLinee WHERE IVA=0 AND Natura='" & ADR2a3.Item(0).ToString.Replace("'", "''") & "'"
                                    Dim ADO_Comando262a3 = New OleDbCommand(Comando, objConnectionFTPA)
                                    ADR2a32 = ADO_Comando262a3.ExecuteReader()
                                    ADR2a32.Read()
                                    ' Zero-rate blocks print the rate as the fixed text 0.00,
                                    ' followed by the nature code that separates them.
                                    Riga = Riga & SpazioAvanti & "Aliquota IVA (%): 0.00" & vbCrLf
                                    Riga = Riga & SpazioAvanti & "Natura: " & ADR2a3.Item(0) & vbCrLf
                                    If Not NumeroConDecimali(ADR2a32.Item(0)) = "0.00" Then
                                        Riga = Riga & SpazioAvanti & "Spese accessorie: " & NumeroConDecimali(ADR2a32.Item(0)) & vbCrLf
                                    End If
                                    If Not NumeroConDecimali(ADR2a32.Item(1)) = "0.00" Then
                                        Riga = Riga & SpazioAvanti & "Arrotondamento: " & NumeroConDecimali(ADR2a32.Item(1)) & vbCrLf
                                    End If
                                    Riga = Riga & SpazioAvanti & "Totale imponibile/importo: " & NumeroConDecimali(ADR2a32.Item(2)) & vbCrLf
                                    Riga = Riga & SpazioAvanti & "Totale imposta: " & NumeroConDecimali((ADR2a32.Item(3) + ((i2 / 100) * ADR2a.Item(0))) / 10000) & vbCrLf
                                    Comando = "SELECT EsigibilitaIVA,RifNormativa FROM DatiRiepilogoLinee WHERE IVA=0 AND Natura='" & ADR2a3.Item(0).ToString.Replace("'", "''") & "'"
                                    Dim ADO_Comando26a2322 = New OleDbCommand(Comando, objConnectionFTPA)
                                    ADR2a033 = ADO_Comando26a2322.ExecuteReader()
                                    ADR2a033.Read()
                                    ' In this zero-rate branch, "I" is described as immediate and
                                    ' any other code as deferred.
                                    If Not ADR2a033.Item(0) = "" Then
                                        If ADR2a033.Item(0) = "I" Then
                                            Carattere = " (esigibilità immediata)"
                                        Else
                                            Carattere = " (esigibilità differita)"
                                        End If
                                        Riga = Riga & SpazioAvanti & "Esigibilità IVA: " & ADR2a033.Item(0) & Carattere & vbCrLf
                                    End If
                                    If Not ADR2a033.Item(1) = "" Then
                                        Riga = Riga & SpazioAvanti & "Riferimento normativo: " & ADR2a033.Item(1) & vbCrLf
                                    End If
                                    ADR2a033.Close()
                                    Riga = Riga & vbCrLf
                                    ADR2a32.Close()
                                Next
                                ADR2a3.Close()
                            End If
                        End If
                    Next
                    ADR2a.Close()
                End If


                ' Closing here means the next invoice's summary reopens the connection at its own
                ' open check.
                If (objConnectionFTPA.State = ConnectionState.Open) Then
                    objConnectionFTPA.Close()
                End If

            End If

            ' Indentation is appended with no line break, so it prefixes whatever section text
            ' follows.
            Riga = Riga & SpazioAvanti


            'Dati Veicoli
            If DataGridView19.RowCount > 0 Then
                ' Only the first vehicle row matching the invoice is printed, and Exit For ends
                ' the scan.
                For l = 0 To DataGridView19.RowCount - 1
                    If DataGridView19.Item(1, l).Value = k Then
                        Riga = Riga & "Dati Veicoli" & vbCrLf
                        Riga = Riga & SpazioAvanti & "Data: " & DataGridView19.Item(2, l).Value & vbCrLf
                        Riga = Riga & SpazioAvanti & "Tot.Percorso: " & DataGridView19.Item(3, l).Value & vbCrLf
                        Riga = Riga & vbCrLf
                        Exit For
                    End If
                Next
            End If

            'Dati Pagamento
            If DataGridView21.RowCount > 0 Then
                ' Only the first payment row matching the invoice is printed, so one payment
                ' heading and one payment detail appear per invoice.
                For l = 0 To DataGridView21.RowCount - 1
                    If DataGridView21.Item(1, l).Value = k Then
                        Riga = Riga & "Dati Pagamento" & vbCrLf
                        Riga = Riga & SpazioAvanti & "Condizioni Pagamento: " & DataGridView21.Item(2, l).Value & vbCrLf
                        Riga = Riga & "Dettaglio Pagamento" & vbCrLf
                        If Not DataGridView21.Item(3, l).Value = "" Then
                            Riga = Riga & SpazioAvanti & "Beneficiario: " & DataGridView21.Item(3, l).Value & vbCrLf
                        End If
                        Riga = Riga & SpazioAvanti & "Modalità pagamento:" & DataGridView21.Item(4, l).Value & vbCrLf
                        If Not DataGridView21.Item(5, l).Value = "AAAA-MM-GG" Then
                            Riga = Riga & SpazioAvanti & "Data riferimento termini pagamento: " & DataGridView21.Item(5, l).Value & vbCrLf
                        End If
                        ' A payment-days value equal to the text "0" is hidden. Due date and
                        ' amount are always printed for a matched row.
                        If Not DataGridView21.Item(6, l).Value = "0" Then
                            Riga = Riga & SpazioAvanti & "Giorni termini pagamento: " & DataGridView21.Item(6, l).Value & vbCrLf
                        End If
                        Riga = Riga & SpazioAvanti & "Data scadenza pagamento: " & DataGridView21.Item(7, l).Value & vbCrLf
                        Riga = Riga & SpazioAvanti & "Importo pagamento: " & DataGridView21.Item(8, l).Value & vbCrLf
                        If Not DataGridView21.Item(9, l).Value = "" Then
                            Riga = Riga & SpazioAvanti & "Codice ufficio postale: " & DataGridView21.Item(9, l).Value & vbCrLf
                        End If

                        ' The receipt-holder fields are printed for every payment method except
                        ' MP01 and MP16.
                        If DataGridView21.Item(4, l).Value <> "MP01" And DataGridView21.Item(4, l).Value <> "MP16" Then
                            Riga = Riga & SpazioAvanti & "Cognome quietanza: " & DataGridView21.Item(10, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & "Nome quietanza: " & DataGridView21.Item(11, l).Value & vbCrLf
                            Riga = Riga & SpazioAvanti & "CFquietanza: " & DataGridView21.Item(12, l).Value & vbCrLf
                            If Not DataGridView21.Item(13, l).Value = "" Then
                                Riga = Riga & SpazioAvanti & "Titolo quietanza: " & DataGridView21.Item(13, l).Value & vbCrLf
                            End If
                        End If
                        If Not DataGridView21.Item(14, l).Value = "" Then
                            Riga = Riga & SpazioAvanti & "Istituto finanziario: " & DataGridView21.Item(14, l).Value & vbCrLf
                        End If
                        If Not DataGridView21.Item(15, l).Value = "" Then
                            Riga = Riga & SpazioAvanti & "IBAN: " & DataGridView21.Item(15, l).Value & vbCrLf
                        End If
                        If Not DataGridView21.Item(16, l).Value = "" Then
                            Riga = Riga & SpazioAvanti & "ABI: " & DataGridView21.Item(16, l).Value & vbCrLf
                        End If
                        If Not DataGridView21.Item(17, l).Value = "" Then
                            Riga = Riga & SpazioAvanti & "CAB: " & DataGridView21.Item(17, l).Value & vbCrLf
                        End If
                        If Not DataGridView21.Item(18, l).Value = "" Then
                            Riga = Riga & SpazioAvanti & "BIC: " & DataGridView21.Item(18, l).Value & vbCrLf
                        End If
                        ' The text "0.00" hides the early-payment discount and the late-payment
                        ' penalty, and the AAAA-MM-GG mask hides their dates.
                        If Not DataGridView21.Item(19, l).Value = "0.00" Then
                            Riga = Riga & SpazioAvanti & "Sconto pagamento anticipato: " & DataGridView21.Item(19, l).Value & vbCrLf
                        End If
                        If Not DataGridView21.Item(20, l).Value = "AAAA-MM-GG" Then
                            Riga = Riga & SpazioAvanti & "Data limite pagamento anticipato: " & DataGridView21.Item(20, l).Value & vbCrLf
                        End If
                        If Not DataGridView21.Item(21, l).Value = "0.00" Then
                            Riga = Riga & SpazioAvanti & "Penalità pagamenti ritardati: " & DataGridView21.Item(21, l).Value & vbCrLf
                        End If
                        If Not DataGridView21.Item(22, l).Value = "AAAA-MM-GG" Then
                            Riga = Riga & SpazioAvanti & "Data decorrenza penale: " & DataGridView21.Item(22, l).Value & vbCrLf
                        End If
                        If Not DataGridView21.Item(23, l).Value = "" Then
                            Riga = Riga & SpazioAvanti & "Codice pagamento: " & DataGridView21.Item(23, l).Value & vbCrLf
                        End If
                        Riga = Riga & vbCrLf
                        Exit For
                    End If
                Next
            End If


            UNO = 0
            ' The attachments heading appears once per invoice. Each attachment prints its name,
            ' algorithm, optional format and description, then the full attachment content from
            ' column 2.
            If DataGridView22.RowCount > 0 Then
                For l = 0 To DataGridView22.RowCount - 1
                    If DataGridView22.Item(1, l).Value = k Then
                        If UNO = 0 Then
                            Riga = Riga & "Allegati" & vbCrLf
                            UNO = 1
                        End If
                        Riga = Riga & SpazioAvanti & "Nome attachment: " & DataGridView22.Item(3, l).Value & vbCrLf
                        Riga = Riga & SpazioAvanti & "Algoritmo compressione: " & DataGridView22.Item(4, l).Value & vbCrLf
                        If Not DataGridView22.Item(5, l).Value = "" Then
                            Riga = Riga & SpazioAvanti & "Formato attachment: " & DataGridView22.Item(5, l).Value & vbCrLf
                        End If
                        If Not DataGridView22.Item(6, l).Value = "" Then
                            Riga = Riga & SpazioAvanti & "Descrizione attachment: " & DataGridView22.Item(6, l).Value & vbCrLf
                        End If

                        Riga = Riga & SpazioAvanti & "Attachment: " & DataGridView22.Item(2, l).Value & vbCrLf
                        Riga = Riga & vbCrLf
                    End If
                Next
            End If
            UNO = 0
        Next
        ' The finished text is handed over through VARTextbox2, the method's only output.
        VARTextbox2 = Riga
    End Sub
End Class
