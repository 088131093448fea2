' Builds, in one pass of string concatenation, the XML text of an electronic invoice whose root
' element carries versione FPR12, and leaves the result in VARTextbox172. The header is written
' once, from the form's text boxes, check boxes, radio buttons and VARCombobox fields. After it
' comes one FatturaElettronicaBody per row of DataGridView1: the key in that row's column 1
' selects, through column 1 of every other grid, the rows that belong to that invoice. The VAT
' summary for each invoice is worked out through the scratch table DatiRiepilogoLinee on
' objConnectionFTPA, which is emptied, filled with the invoice's lines and then queried grouped by
' rate and by Natura. At the end, unless Principale.TextBox7 reads SI, the whole text is replaced
' by a fixed notice.
Partial Public Class FatturePR12
    Inherits System.Windows.Forms.Form

    Private Sub VisualizzazioneXML()

        ' Z holds the key of the invoice being written. It is read from column 1 of the current
        ' DataGridView1 row, and every child grid (cassa, discounts, orders, lines, payments and
        ' so on) is filtered by comparing its own column 1 with it. A body therefore only gets
        ' child data whose key matches exactly.
        Dim Z As Integer
        ' NR is the indentation unit. Each nesting level repeats it once more, so a child element
        ' at depth four is prefixed with four tabs. The layout comes from these prefixes, because
        ' no XML writer is used.
        Dim NR As String

        ' VarTesto gathers the whole document from the prolog to the closing root tag. It is
        ' copied to VARTextbox172 only at the very end, after the Principale.TextBox7 check has
        ' had the chance to replace it.
        Dim VarTesto As String = ""

        ' A tab is used as the indent. Changing NR changes the indentation of every line at once,
        ' because every append builds its prefix from it.
        NR = vbTab
        ' The prolog and the root start tag are split over four appends. The root attributes carry
        ' the schema location, the xsi, p and ds namespace bindings and versione FPR12. Child
        ' elements are written without a prefix, so they are in no namespace, and the matching
        ' root close tag is appended only after the body loop.
        VarTesto = "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbNewLine
        VarTesto &= "<p:FatturaElettronica xsi:schemaLocation=""http://ivaservizi.agenziaentrate.gov.it/docs/xsd/fatture/v1.2" & vbNewLine
        VarTesto &= "fatturaordinaria_v1.2.xsd "" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance""" & vbNewLine
        VarTesto &= "xmlns:p=""http://ivaservizi.agenziaentrate.gov.it/docs/xsd/fatture/v1.2""" & vbNewLine
        VarTesto &= "xmlns:ds=""http://www.w3.org/2000/09/xmldsig#"" versione=""FPR12"">" & vbNewLine

        ' ********************************************************INTESTAZIONE

        'DATI TRASMISSIONE

        Dim Doc As Integer
        ' MyDocOriginale is set to Doc at the start of each body iteration. It is the row index
        ' used for every DataGridView1 cell read of the current invoice, while Z is the value used
        ' to match rows in the other grids.
        Dim MyDocOriginale As Integer

        ' The header is written once, before the loop over DataGridView1, so every body in the
        ' same output shares one set of transmitter, seller, buyer and third-party data.
        VarTesto &= NR & "<FatturaElettronicaHeader>" & vbNewLine
        VarTesto &= NR & NR & "<DatiTrasmissione>" & vbNewLine
        VarTesto &= NR & NR & NR & "<IdTrasmittente>" & vbNewLine
        ' The country codes come from the VARCombobox fields and not from combo box controls read
        ' here, so those fields must already hold the selected values when this method is called.
        VarTesto &= NR & NR & NR & NR & "<IdPaese>" & VARCombobox1 & "</IdPaese>" & vbNewLine
        VarTesto &= NR & NR & NR & NR & "<IdCodice>" & TextBox3.Text & "</IdCodice>" & vbNewLine
        VarTesto &= NR & NR & NR & "</IdTrasmittente>" & vbNewLine
        ' Removing the NNNN-AAAA placeholder means an untouched box yields an empty
        ' ProgressivoInvio element instead of the placeholder text. Any other content is written
        ' unchanged.
        VarTesto &= NR & NR & NR & "<ProgressivoInvio>" & TextBox4.Text.Replace("NNNN-AAAA", "") & "</ProgressivoInvio>" & vbNewLine
        VarTesto &= NR & NR & NR & "<FormatoTrasmissione>" & TextBox5.Text & "</FormatoTrasmissione>" & vbNewLine
        VarTesto &= NR & NR & NR & "<CodiceDestinatario>" & TextBox6.Text & "</CodiceDestinatario>" & vbNewLine
        ' ContattiTrasmittente is opened only when the phone or the email is present, so the
        ' wrapper never appears empty. With only an email, the block holds just the Email child.
        If TextBox7.Text <> "" Or TextBox8.Text <> "" Then
            VarTesto &= NR & NR & NR & "<ContattiTrasmittente>" & vbNewLine
            If TextBox7.Text <> "" Then
                VarTesto &= NR & NR & NR & NR & "<Telefono>" & TextBox7.Text & "</Telefono>" & vbNewLine
            End If
            If TextBox8.Text <> "" Then
                VarTesto &= NR & NR & NR & NR & "<Email>" & TextBox8.Text & "</Email>" & vbNewLine
            End If
            VarTesto &= NR & NR & NR & "</ContattiTrasmittente>" & vbNewLine
        End If
        ' When the recipient code equals the seven-zero text, the PEC address from TextBox209 is
        ' added. Any other code, including an empty one, leaves PECDestinatario out.
        If TextBox6.Text = "0000000" Then
            VarTesto &= NR & NR & "<PECDestinatario>" & TextBox209.Text & "</PECDestinatario>" & vbNewLine
        End If
        VarTesto &= NR & NR & "</DatiTrasmissione>" & vbNewLine

        'PERSONA FISICA O GIURIDICA ***********  SEZIONE CEDENTE

        VarTesto &= NR & NR & "<CedentePrestatore>" & vbNewLine
        ' The seller's IdFiscaleIVA is written even when TextBox11 is empty. CodiceFiscale, by
        ' contrast, appears only when TextBox12 has text.
        VarTesto &= NR & NR & NR & "<DatiAnagrafici>" & vbNewLine

        VarTesto &= NR & NR & NR & NR & "<IdFiscaleIVA>" & vbNewLine
        VarTesto &= NR & NR & NR & NR & NR & "<IdPaese>" & VARCombobox2 & "</IdPaese>" & vbNewLine
        VarTesto &= NR & NR & NR & NR & NR & "<IdCodice>" & TextBox11.Text & "</IdCodice>" & vbNewLine
        VarTesto &= NR & NR & NR & NR & "</IdFiscaleIVA>" & vbNewLine
        If TextBox12.Text <> "" Then
            VarTesto &= NR & NR & NR & NR & "<CodiceFiscale>" & TextBox12.Text & "</CodiceFiscale>" & vbNewLine
        End If

        VarTesto &= NR & NR & NR & NR & "<Anagrafica>" & vbNewLine
        ' RadioButton1 chooses between the company form and the person form. When it is checked,
        ' only Denominazione is written. When it is not, Nome and Cognome are written even if
        ' empty, and Titolo and CodiceEORI are added only when filled.
        If RadioButton1.Checked = True Then
            VarTesto &= NR & NR & NR & NR & NR & "<Denominazione>" & TextBox13.Text & "</Denominazione>" & vbNewLine
        Else
            VarTesto &= NR & NR & NR & NR & NR & "<Nome>" & TextBox14.Text & "</Nome>" & vbNewLine
            VarTesto &= NR & NR & NR & NR & NR & "<Cognome>" & TextBox15.Text & "</Cognome>" & vbNewLine
            If TextBox16.Text <> "" Then
                VarTesto &= NR & NR & NR & NR & NR & "<Titolo>" & TextBox16.Text & "</Titolo>" & vbNewLine
            End If
            If TextBox17.Text <> "" Then
                VarTesto &= NR & NR & NR & NR & NR & "<CodiceEORI>" & TextBox17.Text & "</CodiceEORI>" & vbNewLine
            End If
        End If
        VarTesto &= NR & NR & NR & NR & "</Anagrafica>" & vbNewLine

        ' Each professional-register field is tested on its own, so any subset of the four can
        ' appear and none depends on the others.
        If TextBox18.Text <> "" Then
            VarTesto &= NR & NR & NR & NR & "<AlboProfessionale>" & TextBox18.Text & "</AlboProfessionale>" & vbNewLine
        End If
        If TextBox19.Text <> "" Then
            VarTesto &= NR & NR & NR & NR & "<ProvinciaAlbo>" & TextBox19.Text & "</ProvinciaAlbo>" & vbNewLine
        End If
        If TextBox20.Text <> "" Then
            VarTesto &= NR & NR & NR & NR & "<NumeroIscrizioneAlbo>" & TextBox20.Text & "</NumeroIscrizioneAlbo>" & vbNewLine
        End If
        ' The register date is skipped both when it is empty and when it still shows the
        ' AAAA-MM-GG placeholder. The same placeholder test recurs below for line, payment and
        ' management dates.
        If TextBox21.Text <> "" And TextBox21.Text <> "AAAA-MM-GG" Then
            VarTesto &= NR & NR & NR & NR & "<DataIscrizionealbo>" & TextBox21.Text & "</DataIscrizionealbo>" & vbNewLine
        End If

        ' RegimeFiscale is appended before the check, so an empty box still produces an empty
        ' element. The critical message box only warns; the build then continues to the end.
        VarTesto &= NR & NR & NR & NR & "<RegimeFiscale>" & TextBox22.Text & "</RegimeFiscale>" & vbNewLine
        If TextBox22.Text = "" Then
            MsgBox("Attenzione! Regime Fiscale non indicato!", MsgBoxStyle.Critical)
        End If
        VarTesto &= NR & NR & NR & "</DatiAnagrafici>" & vbNewLine

        ' SEDE
        VarTesto &= NR & NR & NR & "<Sede>" & vbNewLine
        ' In the seller's Sede, Indirizzo, CAP, Comune and Nazione are written even when empty.
        ' Only NumeroCivico and Provincia are optional.
        VarTesto &= NR & NR & NR & NR & "<Indirizzo>" & TextBox23.Text & "</Indirizzo>" & vbNewLine
        If TextBox24.Text <> "" Then
            VarTesto &= NR & NR & NR & NR & "<NumeroCivico>" & TextBox24.Text & "</NumeroCivico>" & vbNewLine
        End If
        VarTesto &= NR & NR & NR & NR & "<CAP>" & TextBox25.Text & "</CAP>" & vbNewLine
        VarTesto &= NR & NR & NR & NR & "<Comune>" & TextBox26.Text & "</Comune>" & vbNewLine
        ' Provincia is written only when the nation field is IT, and its parentheses are stripped,
        ' so text such as (MI) becomes MI. For any other nation the element is left out, even when
        ' TextBox27 holds text.
        If VARCombobox3 = "IT" Then
            VarTesto &= NR & NR & NR & NR & "<Provincia>" & TextBox27.Text.Replace("(", "").Replace(")", "") & "</Provincia>" & vbNewLine
        End If
        VarTesto &= NR & NR & NR & NR & "<Nazione>" & VARCombobox3 & "</Nazione>" & vbNewLine
        VarTesto &= NR & NR & NR & "</Sede>" & vbNewLine

        ' CheckBox4 adds StabileOrganizzazione. Unlike Sede, its Provincia is written for any
        ' nation, and its Nazione is read from TextBox33 rather than from a VARCombobox field.
        If CheckBox4.Checked Then
            VarTesto &= NR & NR & NR & "<StabileOrganizzazione>" & vbNewLine
            VarTesto &= NR & NR & NR & NR & "<Indirizzo>" & TextBox28.Text & "</Indirizzo>" & vbNewLine
            If TextBox29.Text <> "" Then
                VarTesto &= NR & NR & NR & NR & "<NumeroCivico>" & TextBox29.Text & "</NumeroCivico>" & vbNewLine
            End If
            VarTesto &= NR & NR & NR & NR & "<CAP>" & TextBox30.Text & "</CAP>" & vbNewLine
            VarTesto &= NR & NR & NR & NR & "<Comune>" & TextBox31.Text & "</Comune>" & vbNewLine
            VarTesto &= NR & NR & NR & NR & "<Provincia>" & TextBox32.Text.Replace("(", "").Replace(")", "") & "</Provincia>" & vbNewLine
            VarTesto &= NR & NR & NR & NR & "<Nazione>" & TextBox33.Text & "</Nazione>" & vbNewLine
            VarTesto &= NR & NR & NR & "</StabileOrganizzazione>" & vbNewLine
        End If

        ' CheckBox5 enables IscrizioneREA. CapitaleSociale appears when any of CheckBox6,
        ' CheckBox7 or CheckBox8 is ticked, SocioUnico only with CheckBox8. StatoLiquidazione is
        ' written whenever the block itself is.
        If CheckBox5.Checked Then
            VarTesto &= NR & NR & NR & "<IscrizioneREA>" & vbNewLine
            VarTesto &= NR & NR & NR & NR & "<Ufficio>" & TextBox34.Text & "</Ufficio>" & vbNewLine
            VarTesto &= NR & NR & NR & NR & "<NumeroREA>" & TextBox35.Text & "</NumeroREA>" & vbNewLine
            If CheckBox6.Checked Or CheckBox7.Checked Or CheckBox8.Checked Then
                VarTesto &= NR & NR & NR & NR & "<CapitaleSociale>" & TextBox36.Text & "</CapitaleSociale>" & vbNewLine
            End If
            If CheckBox8.Checked Then
                VarTesto &= NR & NR & NR & NR & "<SocioUnico>" & VARCombobox4 & "</SocioUnico>" & vbNewLine
            End If
            VarTesto &= NR & NR & NR & NR & "<StatoLiquidazione>" & VARCombobox5 & "</StatoLiquidazione>" & vbNewLine
            VarTesto &= NR & NR & NR & "</IscrizioneREA>" & vbNewLine
        End If

        ' Seller contacts follow the same wrapper rule as the transmitter contacts. Contatti opens
        ' only if phone, fax or email is filled, and each child is added only when its own box is
        ' non-empty.
        If TextBox37.Text <> "" Or TextBox38.Text <> "" Or TextBox39.Text <> "" Then
            VarTesto &= NR & NR & NR & "<Contatti>" & vbNewLine
            If TextBox37.Text <> "" Then
                VarTesto &= NR & NR & NR & NR & "<Telefono>" & TextBox37.Text & "</Telefono>" & vbNewLine
            End If

            If TextBox38.Text <> "" Then
                VarTesto &= NR & NR & NR & NR & "<Fax>" & TextBox38.Text & "</Fax>" & vbNewLine
            End If

            If TextBox39.Text <> "" Then
                VarTesto &= NR & NR & NR & NR & "<Email>" & TextBox39.Text & "</Email>" & vbNewLine
            End If

            VarTesto &= NR & NR & NR & "</Contatti>" & vbNewLine
        End If

        If TextBox40.Text <> "" Then
            ' This reference is written inside CedentePrestatore, after Contatti, and only when
            ' TextBox40 is not empty.
            VarTesto &= NR & NR & NR & "<RiferimentoAmministrazione>" & TextBox40.Text & "</RiferimentoAmministrazione>" & vbNewLine
        End If

        VarTesto &= NR & NR & "</CedentePrestatore>" & vbNewLine

        'RAPPRESENTANTE FISCALE*********

        If CheckBox1.Checked Then
            ' With CheckBox1 ticked, the seller's fiscal representative is written as a sibling
            ' after CedentePrestatore closes. Its identity follows the seller's pattern, with
            ' RadioButton3 choosing Denominazione or Nome and Cognome.
            VarTesto &= NR & NR & "<RappresentanteFiscale>" & vbNewLine

            VarTesto &= NR & NR & NR & "<DatiAnagrafici>" & vbNewLine

            VarTesto &= NR & NR & NR & NR & "<IdFiscaleIVA>" & vbNewLine
            VarTesto &= NR & NR & NR & NR & NR & "<IdPaese>" & VARCombobox6 & "</IdPaese>" & vbNewLine
            VarTesto &= NR & NR & NR & NR & NR & "<IdCodice>" & TextBox43.Text & "</IdCodice>" & vbNewLine
            VarTesto &= NR & NR & NR & NR & "</IdFiscaleIVA>" & vbNewLine
            If TextBox44.Text <> "" Then
                VarTesto &= NR & NR & NR & NR & "<CodiceFiscale>" & TextBox44.Text & "</CodiceFiscale>" & vbNewLine
            End If

            VarTesto &= NR & NR & NR & NR & "<Anagrafica>" & vbNewLine
            If RadioButton3.Checked Then
                VarTesto &= NR & NR & NR & NR & NR & "<Denominazione>" & TextBox45.Text & "</Denominazione>" & vbNewLine
            Else
                VarTesto &= NR & NR & NR & NR & NR & "<Nome>" & TextBox46.Text & "</Nome>" & vbNewLine
                VarTesto &= NR & NR & NR & NR & NR & "<Cognome>" & TextBox47.Text & "</Cognome>" & vbNewLine
                If TextBox48.Text <> "" Then
                    VarTesto &= NR & NR & NR & NR & NR & "<Titolo>" & TextBox48.Text & "</Titolo>" & vbNewLine
                End If
                If TextBox49.Text <> "" Then
                    VarTesto &= NR & NR & NR & NR & NR & "<CodiceEORI>" & TextBox49.Text & "</CodiceEORI>" & vbNewLine
                End If
            End If

            VarTesto &= NR & NR & NR & NR & "</Anagrafica>" & vbNewLine
            VarTesto &= NR & NR & NR & "</DatiAnagrafici>" & vbNewLine
            VarTesto &= NR & NR & "</RappresentanteFiscale>" & vbNewLine
        End If

        ' PERSONA GIURIDICA O FISICA SEZIONE CESSIONARIO

        VarTesto &= NR & NR & "<CessionarioCommittente>" & vbNewLine
        ' For the buyer, the tax identity is exclusive. An empty TextBox55 writes IdFiscaleIVA
        ' from VARCombobox7 and TextBox56. Any text in TextBox55 writes only CodiceFiscale, and
        ' the VAT fields are then ignored.
        VarTesto &= NR & NR & NR & "<DatiAnagrafici>" & vbNewLine

        If TextBox55.Text = "" Then
            VarTesto &= NR & NR & NR & NR & "<IdFiscaleIVA>" & vbNewLine
            VarTesto &= NR & NR & NR & NR & NR & "<IdPaese>" & VARCombobox7 & "</IdPaese>" & vbNewLine
            VarTesto &= NR & NR & NR & NR & NR & "<IdCodice>" & TextBox56.Text & "</IdCodice>" & vbNewLine
            VarTesto &= NR & NR & NR & NR & "</IdFiscaleIVA>" & vbNewLine
        Else
            VarTesto &= NR & NR & NR & NR & "<CodiceFiscale>" & TextBox55.Text & "</CodiceFiscale>" & vbNewLine
        End If


        VarTesto &= NR & NR & NR & NR & "<Anagrafica>" & vbNewLine
        ' RadioButton5 picks the buyer's name form in the same way as RadioButton1 does for the
        ' seller: Denominazione alone, or Nome and Cognome with optional Titolo and CodiceEORI.
        If RadioButton5.Checked = True Then
            VarTesto &= NR & NR & NR & NR & NR & "<Denominazione>" & TextBox54.Text & "</Denominazione>" & vbNewLine
        Else
            VarTesto &= NR & NR & NR & NR & NR & "<Nome>" & TextBox53.Text & "</Nome>" & vbNewLine
            VarTesto &= NR & NR & NR & NR & NR & "<Cognome>" & TextBox52.Text & "</Cognome>" & vbNewLine
            If TextBox51.Text <> "" Then
                VarTesto &= NR & NR & NR & NR & NR & "<Titolo>" & TextBox51.Text & "</Titolo>" & vbNewLine
            End If
            If TextBox50.Text <> "" Then
                VarTesto &= NR & NR & NR & NR & NR & "<CodiceEORI>" & TextBox50.Text & "</CodiceEORI>" & vbNewLine
            End If
        End If

        VarTesto &= NR & NR & NR & NR & "</Anagrafica>" & vbNewLine
        VarTesto &= NR & NR & NR & "</DatiAnagrafici>" & vbNewLine

        VarTesto &= NR & NR & NR & "<Sede>" & vbNewLine
        ' The buyer's Sede mirrors the seller's. NumeroCivico is written only when filled, and
        ' Provincia only when VARCombobox8 is IT, with its parentheses removed.
        VarTesto &= NR & NR & NR & NR & "<Indirizzo>" & TextBox63.Text & "</Indirizzo>" & vbNewLine
        If TextBox62.Text <> "" Then
            VarTesto &= NR & NR & NR & NR & "<NumeroCivico>" & TextBox62.Text & "</NumeroCivico>" & vbNewLine
        End If
        VarTesto &= NR & NR & NR & NR & "<CAP>" & TextBox61.Text & "</CAP>" & vbNewLine
        VarTesto &= NR & NR & NR & NR & "<Comune>" & TextBox60.Text & "</Comune>" & vbNewLine
        If VARCombobox8 = "IT" Then
            VarTesto &= NR & NR & NR & NR & "<Provincia>" & TextBox59.Text.Replace("(", "").Replace(")", "") & "</Provincia>" & vbNewLine
        End If
        VarTesto &= NR & NR & NR & NR & "<Nazione>" & VARCombobox8 & "</Nazione>" & vbNewLine

        VarTesto &= NR & NR & NR & "</Sede>" & vbNewLine

        If CheckBox29.Checked Then
            ' CheckBox29 enables the buyer's permanent establishment. In this block NumeroCivico
            ' is written even when empty, and Provincia is written for any nation, with its
            ' parentheses removed.
            VarTesto &= NR & NR & NR & "<StabileOrganizzazione>" & vbNewLine
            VarTesto &= NR & NR & NR & NR & "<Indirizzo>" & TextBox215.Text & "</Indirizzo>" & vbNewLine
            VarTesto &= NR & NR & NR & NR & "<NumeroCivico>" & TextBox214.Text & "</NumeroCivico>" & vbNewLine
            VarTesto &= NR & NR & NR & NR & "<CAP>" & TextBox213.Text & "</CAP>" & vbNewLine
            VarTesto &= NR & NR & NR & NR & "<Comune>" & TextBox212.Text & "</Comune>" & vbNewLine
            VarTesto &= NR & NR & NR & NR & "<Provincia>" & TextBox211.Text.Replace("(", "").Replace(")", "") & "</Provincia>" & vbNewLine
            VarTesto &= NR & NR & NR & NR & "<Nazione>" & TextBox210.Text & "</Nazione>" & vbNewLine
            VarTesto &= NR & NR & NR & "</StabileOrganizzazione>" & vbNewLine
        End If

        'RAPPRESENTANTE FISCALE*********

        If CheckBox30.Checked Then
            ' With CheckBox30 ticked, this representative is written inside
            ' CessionarioCommittente, before the buyer element closes. It has only IdFiscaleIVA
            ' and a name form chosen by RadioButton13, with no CodiceFiscale, Titolo or
            ' CodiceEORI.
            VarTesto &= NR & NR & "<RappresentanteFiscale>" & vbNewLine

            VarTesto &= NR & NR & NR & "<DatiAnagrafici>" & vbNewLine

            VarTesto &= NR & NR & NR & NR & "<IdFiscaleIVA>" & vbNewLine
            VarTesto &= NR & NR & NR & NR & NR & "<IdPaese>" & VARCombobox34 & "</IdPaese>" & vbNewLine
            VarTesto &= NR & NR & NR & NR & NR & "<IdCodice>" & TextBox222.Text & "</IdCodice>" & vbNewLine
            VarTesto &= NR & NR & NR & NR & "</IdFiscaleIVA>" & vbNewLine

            VarTesto &= NR & NR & NR & NR & "<Anagrafica>" & vbNewLine
            If RadioButton13.Checked Then
                VarTesto &= NR & NR & NR & NR & NR & "<Denominazione>" & TextBox220.Text & "</Denominazione>" & vbNewLine
            Else
                VarTesto &= NR & NR & NR & NR & NR & "<Nome>" & TextBox219.Text & "</Nome>" & vbNewLine
                VarTesto &= NR & NR & NR & NR & NR & "<Cognome>" & TextBox218.Text & "</Cognome>" & vbNewLine
            End If
            VarTesto &= NR & NR & NR & NR & "</Anagrafica>" & vbNewLine
            VarTesto &= NR & NR & NR & "</DatiAnagrafici>" & vbNewLine
            VarTesto &= NR & NR & "</RappresentanteFiscale>" & vbNewLine
        End If

        VarTesto &= NR & NR & "</CessionarioCommittente>" & vbNewLine

        ' PERSONA GIURIDICA O FISICA SEZIONE SOGGETTO TERZO O COMITTENTE

        If CheckBox3.Checked Then
            ' CheckBox3 adds the third-party or issuer block after the buyer. Its identity follows
            ' the same pattern, driven by RadioButton7, and SoggettoEmittente from VARCombobox10
            ' is placed after DatiAnagrafici.
            VarTesto &= NR & NR & "<TerzoIntermediarioOSoggettoEmittente>" & vbNewLine
            VarTesto &= NR & NR & NR & "<DatiAnagrafici>" & vbNewLine
            VarTesto &= NR & NR & NR & NR & "<IdFiscaleIVA>" & vbNewLine
            VarTesto &= NR & NR & NR & NR & NR & "<IdPaese>" & VARCombobox9 & "</IdPaese>" & vbNewLine
            VarTesto &= NR & NR & NR & NR & NR & "<IdCodice>" & TextBox70.Text & "</IdCodice>" & vbNewLine
            VarTesto &= NR & NR & NR & NR & "</IdFiscaleIVA>" & vbNewLine
            If TextBox69.Text <> "" Then
                VarTesto &= NR & NR & NR & NR & "<CodiceFiscale>" & TextBox69.Text & "</CodiceFiscale>" & vbNewLine
            End If

            VarTesto &= NR & NR & NR & NR & "<Anagrafica>" & vbNewLine
            If RadioButton7.Checked Then
                VarTesto &= NR & NR & NR & NR & NR & "<Denominazione>" & TextBox68.Text & "</Denominazione>" & vbNewLine
            Else
                VarTesto &= NR & NR & NR & NR & NR & "<Nome>" & TextBox67.Text & "</Nome>" & vbNewLine
                VarTesto &= NR & NR & NR & NR & NR & "<Cognome>" & TextBox66.Text & "</Cognome>" & vbNewLine
                If TextBox65.Text <> "" Then
                    VarTesto &= NR & NR & NR & NR & NR & "<Titolo>" & TextBox65.Text & "</Titolo>" & vbNewLine
                End If
                If TextBox64.Text <> "" Then
                    VarTesto &= NR & NR & NR & NR & NR & "<CodiceEORI>" & TextBox64.Text & "</CodiceEORI>" & vbNewLine
                End If
            End If


            VarTesto &= NR & NR & NR & NR & "</Anagrafica>" & vbNewLine

            VarTesto &= NR & NR & NR & "</DatiAnagrafici>" & vbNewLine
            VarTesto &= NR & NR & NR & "<SoggettoEmittente>" & VARCombobox10 & "</SoggettoEmittente>" & vbNewLine


            VarTesto &= NR & NR & "</TerzoIntermediarioOSoggettoEmittente>" & vbNewLine
        End If


        ' Closing the header here marks the point where the per-invoice loop begins. Nothing after
        ' this line writes header data.
        VarTesto &= NR & "</FatturaElettronicaHeader>" & vbNewLine

        ' **************SEZIONE BODY

        Z = 0
        ' Each DataGridView1 row produces one complete FatturaElettronicaBody, in grid order. With
        ' zero rows the output holds only the header and the root tags.
        For Doc = 0 To DataGridView1.RowCount - 1
            Z = 0
            ' The cell value is converted to Integer on assignment, so a non-numeric key in column
            ' 1 throws InvalidCastException and aborts the whole build.
            Z = DataGridView1.Item(1, Doc).Value
            MyDocOriginale = Doc

            ' ********************SEZIONE DATI GENERALI

            VarTesto &= NR & "<FatturaElettronicaBody>" & vbNewLine
            VarTesto &= NR & NR & "<DatiGenerali>" & vbNewLine
            VarTesto &= NR & NR & NR & "<DatiGeneraliDocumento>" & vbNewLine


            ' TIPO DOCUMENTO


            VarTesto &= NR & NR & NR & NR & "<TipoDocumento>" & DataGridView1.Item(2, MyDocOriginale).Value & "</TipoDocumento>" & vbNewLine
            'codice valuta
            VarTesto &= NR & NR & NR & NR & "<Divisa>" & DataGridView1.Item(3, MyDocOriginale).Value & "</Divisa>" & vbNewLine
            ' The placeholder is stripped from Data, so an unfilled date gives an empty element.
            ' The same column also supplies the year part of Numero just below.
            VarTesto &= NR & NR & NR & NR & "<Data>" & DataGridView1.Item(4, MyDocOriginale).Value.ToString.Replace("AAAA-MM-GG", "") & "</Data>" & vbNewLine
            ' Numero is built from column 5, the first four characters of the date in column 4,
            ' and the suffix in column 6 when it is not blank or a single space. For example,
            ' number 12 with suffix A gives 12/ followed by those four characters, then /A. A date
            ' text shorter than four characters makes Substring throw.
            If DataGridView1.Item(6, MyDocOriginale).Value = "" Or DataGridView1.Item(6, MyDocOriginale).Value = " " Then
                VarTesto &= NR & NR & NR & NR & "<Numero>" & DataGridView1.Item(5, MyDocOriginale).Value & "/" & DataGridView1.Item(4, MyDocOriginale).Value.ToString.Substring(0, 4) & "</Numero>" & vbNewLine
            Else
                VarTesto &= NR & NR & NR & NR & "<Numero>" & DataGridView1.Item(5, MyDocOriginale).Value & "/" & DataGridView1.Item(4, MyDocOriginale).Value.ToString.Substring(0, 4) & "/" & DataGridView1.Item(6, MyDocOriginale).Value & "</Numero>" & vbNewLine
            End If
            ' The whole DatiRitenuta block hinges on column 7. When it is non-empty, the amount,
            ' rate and payment reason in columns 8 to 10 are written without their own emptiness
            ' checks.
            If DataGridView1.Item(7, MyDocOriginale).Value <> "" Then
                VarTesto &= NR & NR & NR & NR & "<DatiRitenuta>" & vbNewLine
                VarTesto &= NR & NR & NR & NR & NR & "<TipoRitenuta>" & DataGridView1.Item(7, MyDocOriginale).Value & "</TipoRitenuta>" & vbNewLine
                VarTesto &= NR & NR & NR & NR & NR & "<ImportoRitenuta>" & DataGridView1.Item(8, MyDocOriginale).Value & "</ImportoRitenuta>" & vbNewLine
                VarTesto &= NR & NR & NR & NR & NR & "<AliquotaRitenuta>" & DataGridView1.Item(9, MyDocOriginale).Value & "</AliquotaRitenuta>" & vbNewLine
                VarTesto &= NR & NR & NR & NR & NR & "<CausalePagamento>" & DataGridView1.Item(10, MyDocOriginale).Value & "</CausalePagamento>" & vbNewLine
                VarTesto &= NR & NR & NR & NR & "</DatiRitenuta>" & vbNewLine
            End If
            ' Bollo is emitted only when column 11 has text, and that same text becomes
            ' ImportoBollo.
            If DataGridView1.Item(11, MyDocOriginale).Value <> "" Then
                VarTesto &= NR & NR & NR & NR & "<Bollo>" & vbNewLine
                VarTesto &= NR & NR & NR & NR & NR & "<ImportoBollo>" & DataGridView1.Item(11, MyDocOriginale).Value & "</ImportoBollo>" & vbNewLine
                VarTesto &= NR & NR & NR & NR & "</Bollo>" & vbNewLine
            End If


            ' DATI CASSA PREVIDENZIALE

            For I = 0 To DataGridView5.RowCount - 1
                ' Each cassa row carrying this invoice's key yields its own
                ' DatiCassaPrevidenziale, in grid order. Column 4 is written as AlCassa and column
                ' 3 as ImportoContributoCassa, so the grid's column order differs from the element
                ' order.
                If DataGridView5.Item(1, I).Value = Z Then
                    VarTesto &= NR & NR & NR & NR & "<DatiCassaPrevidenziale>" & vbNewLine
                    VarTesto &= NR & NR & NR & NR & NR & "<TipoCassa>" & DataGridView5.Item(2, I).Value & "</TipoCassa>" & vbNewLine
                    VarTesto &= NR & NR & NR & NR & NR & "<AlCassa>" & DataGridView5.Item(4, I).Value & "</AlCassa>" & vbNewLine
                    VarTesto &= NR & NR & NR & NR & NR & "<ImportoContributoCassa>" & DataGridView5.Item(3, I).Value & "</ImportoContributoCassa>" & vbNewLine
                    ' ImponibileCassa is skipped only for the exact text 0.00, so 0 or 0,00 would
                    ' still be written. Ritenuta is skipped when it is NO or empty, and Natura is
                    ' added only when the rate text is exactly 0.00.
                    If DataGridView5.Item(5, I).Value <> "0.00" Then
                        VarTesto &= NR & NR & NR & NR & NR & "<ImponibileCassa>" & DataGridView5.Item(5, I).Value & "</ImponibileCassa>" & vbNewLine
                    End If
                    VarTesto &= NR & NR & NR & NR & NR & "<AliquotaIVA>" & DataGridView5.Item(6, I).Value & "</AliquotaIVA>" & vbNewLine
                    If DataGridView5.Item(7, I).Value <> "NO" And DataGridView5.Item(7, I).Value <> "" Then
                        VarTesto &= NR & NR & NR & NR & NR & "<Ritenuta>" & DataGridView5.Item(7, I).Value & "</Ritenuta>" & vbNewLine
                    End If
                    If DataGridView5.Item(6, I).Value = "0.00" Then
                        VarTesto &= NR & NR & NR & NR & NR & "<Natura>" & DataGridView5.Item(8, I).Value & "</Natura>" & vbNewLine
                    End If
                    If DataGridView5.Item(9, I).Value <> "" Then
                        VarTesto &= NR & NR & NR & NR & NR & "<RiferimentoAmministrazione>" & DataGridView5.Item(9, I).Value & "</RiferimentoAmministrazione>" & vbNewLine
                    End If
                    VarTesto &= NR & NR & NR & NR & "</DatiCassaPrevidenziale>" & vbNewLine
                End If
            Next


            ' DATI SCONTO MAGGIORAZIONE rigo

            For F = 0 To DataGridView6.RowCount - 1
                ' Document-level discounts and surcharges come from DataGridView6. Percentuale and
                ' Importo are each dropped when they read 0.00, so a row can carry either one,
                ' both, or neither beside Tipo.
                If DataGridView6.Item(1, F).Value = Z Then
                    VarTesto &= NR & NR & NR & NR & "<ScontoMaggiorazione>" & vbNewLine
                    VarTesto &= NR & NR & NR & NR & NR & "<Tipo>" & DataGridView6.Item(2, F).Value & "</Tipo>" & vbNewLine
                    If DataGridView6.Item(3, F).Value <> "0.00" Then
                        VarTesto &= NR & NR & NR & NR & NR & "<Percentuale>" & DataGridView6.Item(3, F).Value & "</Percentuale>" & vbNewLine
                    End If
                    If DataGridView6.Item(4, F).Value <> "0.00" Then
                        VarTesto &= NR & NR & NR & NR & NR & "<Importo>" & DataGridView6.Item(4, F).Value & "</Importo>" & vbNewLine
                    End If
                    VarTesto &= NR & NR & NR & NR & "</ScontoMaggiorazione>" & vbNewLine
                End If
            Next

            ' IMPORTO TOTALE DELL IMPONIBILE AL NETTO DEL VALORE DI EVENTUALI SCONTO +MAG

            If DataGridView1.Item(12, MyDocOriginale).Value <> "0.00" Then
                ' ImportoTotaleDocumento is omitted when column 12 reads exactly 0.00. A total of
                ' zero in any other spelling is still written.
                VarTesto &= NR & NR & NR & NR & "<ImportoTotaleDocumento>" & DataGridView1.Item(12, MyDocOriginale).Value & "</ImportoTotaleDocumento>" & vbNewLine
            End If

            ' ARROTONDAMENTO INFO SI SI 0.00 SENNO

            If DataGridView1.Item(13, MyDocOriginale).Value <> "0.00" Then
                ' Arrotondamento follows the same rule on column 13: it is omitted only for the
                ' exact 0.00 text.
                VarTesto &= NR & NR & NR & NR & "<Arrotondamento>" & DataGridView1.Item(13, MyDocOriginale).Value & "</Arrotondamento>" & vbNewLine
            End If

            ' CAUSALE MAX 100 CARATTERI

            If DataGridView1.Item(14, MyDocOriginale).Value <> "" Then
                ' The causale text is copied as stored, with no length cut or escaping at this
                ' point.
                VarTesto &= NR & NR & NR & NR & "<Causale>" & DataGridView1.Item(14, MyDocOriginale).Value & "</Causale>" & vbNewLine
            End If

            'Art 73

            If DataGridView1.Item(15, MyDocOriginale).Value <> "" Then
                VarTesto &= NR & NR & NR & NR & "<Art73>" & DataGridView1.Item(15, MyDocOriginale).Value & "</Art73>" & vbNewLine
            End If

            VarTesto &= NR & NR & NR & "</DatiGeneraliDocumento>" & vbNewLine

            'rigo ordini di acquisto

            Dim NumeroOA As String
            Dim DataOA As String
            Dim NumeroRigaOA As String
            Dim CUPOA As String
            Dim CIGOA As String

            ' The five reference groups that follow (orders, contracts, conventions, receipts,
            ' linked invoices) share one grid layout. Column 1 holds the invoice key, column 2 the
            ' line number, column 3 the document number, column 4 the date, column 5 the item
            ' number, and columns 6 and 7 the CUP and CIG codes.
            If DataGridView7.RowCount > 0 Then
                NumeroOA = ""
                DataOA = ""
                NumeroRigaOA = ""
                CUPOA = ""
                CIGOA = ""
                For K = 0 To DataGridView7.RowCount - 1
                    ' Every matching row opens its own DatiOrdineAcquisto, with fields taken from
                    ' that row. Two rows of this invoice with the same order number therefore
                    ' produce two blocks, each listing both line numbers. NumItem, CodiceCup and
                    ' CodiceCIG are added only when non-empty.
                    If DataGridView7.Item(1, K).Value = Z Then
                        VarTesto &= NR & NR & NR & NR & "<DatiOrdineAcquisto>" & vbNewLine
                        NumeroOA = DataGridView7.Item(3, K).Value
                        DataOA = DataGridView7.Item(4, K).Value
                        NumeroRigaOA = DataGridView7.Item(5, K).Value
                        CUPOA = DataGridView7.Item(6, K).Value
                        CIGOA = DataGridView7.Item(7, K).Value
                        For KK = 0 To DataGridView7.RowCount - 1
                            ' The line references are collected from the rows of this document
                            ' with this order number.
                            If DataGridView7.Item(1, KK).Value = Z And DataGridView7.Item(3, KK).Value = NumeroOA Then
                                VarTesto &= NR & NR & NR & NR & NR & "<RiferimentoNumeroLinea>" & DataGridView7.Item(2, KK).Value & "</RiferimentoNumeroLinea>" & vbNewLine
                            End If
                        Next
                        VarTesto &= NR & NR & NR & NR & NR & "<IdDocumento>" & NumeroOA & "</IdDocumento>" & vbNewLine
                        VarTesto &= NR & NR & NR & NR & NR & "<Data>" & DataOA & "</Data>" & vbNewLine
                        If NumeroRigaOA <> "" Then
                            VarTesto &= NR & NR & NR & NR & NR & "<NumItem>" & NumeroRigaOA & "</NumItem>" & vbNewLine
                        End If
                        If CUPOA <> "" Then
                            VarTesto &= NR & NR & NR & NR & NR & "<CodiceCup>" & CUPOA & "</CodiceCup>" & vbNewLine
                        End If
                        If CIGOA <> "" Then
                            VarTesto &= NR & NR & NR & NR & NR & "<CodiceCIG>" & CIGOA & "</CodiceCIG>" & vbNewLine
                        End If
                        VarTesto &= NR & NR & NR & NR & "</DatiOrdineAcquisto>" & vbNewLine
                    End If
                Next
            End If

            ' CONTRATTI **************

            If DataGridView8.RowCount > 0 Then
                Dim NumeroCO As String
                Dim DataCO As String
                Dim NumeroRigaCO As String
                Dim CUPCO As String
                Dim CIGCO As String
                NumeroCO = ""
                DataCO = ""
                NumeroRigaCO = ""
                CUPCO = ""
                CIGCO = ""

                For K = 0 To DataGridView8.RowCount - 1
                    ' Contracts are written like orders. The line references come from every row
                    ' of DataGridView8 whose column 3 equals this contract number.
                    If DataGridView8.Item(1, K).Value = Z Then
                        VarTesto &= NR & NR & NR & NR & "<DatiContratto>" & vbNewLine
                        NumeroCO = DataGridView8.Item(3, K).Value
                        DataCO = DataGridView8.Item(4, K).Value
                        NumeroRigaCO = DataGridView8.Item(5, K).Value
                        CUPCO = DataGridView8.Item(6, K).Value
                        CIGCO = DataGridView8.Item(7, K).Value
                        For KK = 0 To DataGridView8.RowCount - 1
                            If DataGridView8.Item(3, KK).Value = NumeroCO Then
                                VarTesto &= NR & NR & NR & NR & NR & "<RiferimentoNumeroLinea>" & DataGridView8.Item(2, KK).Value & "</RiferimentoNumeroLinea>" & vbNewLine
                            End If
                        Next
                        VarTesto &= NR & NR & NR & NR & NR & "<IdDocumento>" & NumeroCO & "</IdDocumento>" & vbNewLine
                        VarTesto &= NR & NR & NR & NR & NR & "<Data>" & DataCO & "</Data>" & vbNewLine
                        If NumeroRigaCO <> "" Then
                            VarTesto &= NR & NR & NR & NR & NR & "<NumItem>" & NumeroRigaCO & "</NumItem>" & vbNewLine
                        End If
                        If CUPCO <> "" Then
                            VarTesto &= NR & NR & NR & NR & NR & "<CodiceCup>" & CUPCO & "</CodiceCup>" & vbNewLine
                        End If
                        If CIGCO <> "" Then
                            VarTesto &= NR & NR & NR & NR & NR & "<CodiceCIG>" & CIGCO & "</CodiceCIG>" & vbNewLine
                        End If
                        VarTesto &= NR & NR & NR & NR & "</DatiContratto>" & vbNewLine
                    End If
                Next
            End If

            ' CONVENZIONI ****

            If DataGridView9.RowCount > 0 Then
                Dim NumeroCV As String
                Dim DataCV As String
                Dim NumeroRigaCV As String
                Dim CUPCV As String
                Dim CIGCV As String
                NumeroCV = ""
                DataCV = ""
                NumeroRigaCV = ""
                CUPCV = ""
                CIGCV = ""

                For K = 0 To DataGridView9.RowCount - 1
                    ' Conventions follow the same row layout and the same optional NumItem,
                    ' CodiceCup and CodiceCIG rules, using DataGridView9.
                    If DataGridView9.Item(1, K).Value = Z Then
                        VarTesto &= NR & NR & NR & NR & "<DatiConvenzione>" & vbNewLine
                        NumeroCV = DataGridView9.Item(3, K).Value
                        DataCV = DataGridView9.Item(4, K).Value
                        NumeroRigaCV = DataGridView9.Item(5, K).Value
                        CUPCV = DataGridView9.Item(6, K).Value
                        CIGCV = DataGridView9.Item(7, K).Value
                        For KK = 0 To DataGridView9.RowCount - 1
                            If DataGridView9.Item(3, KK).Value = NumeroCV Then
                                VarTesto &= NR & NR & NR & NR & NR & "<RiferimentoNumeroLinea>" & DataGridView9.Item(2, KK).Value & "</RiferimentoNumeroLinea>" & vbNewLine
                            End If
                        Next
                        VarTesto &= NR & NR & NR & NR & NR & "<IdDocumento>" & NumeroCV & "</IdDocumento>" & vbNewLine
                        VarTesto &= NR & NR & NR & NR & NR & "<Data>" & DataCV & "</Data>" & vbNewLine
                        If NumeroRigaCV <> "" Then
                            VarTesto &= NR & NR & NR & NR & NR & "<NumItem>" & NumeroRigaCV & "</NumItem>" & vbNewLine
                        End If
                        If CUPCV <> "" Then
                            VarTesto &= NR & NR & NR & NR & NR & "<CodiceCup>" & CUPCV & "</CodiceCup>" & vbNewLine
                        End If
                        If CIGCV <> "" Then
                            VarTesto &= NR & NR & NR & NR & NR & "<CodiceCIG>" & CIGCV & "</CodiceCIG>" & vbNewLine
                        End If
                        VarTesto &= NR & NR & NR & NR & "</DatiConvenzione>" & vbNewLine
                    End If
                Next
            End If

            ' PREVENTIVI ******

            If DataGridView10.RowCount > 0 Then
                Dim NumeroPR As String
                Dim DataPR As String
                Dim NumeroRigaPR As String
                Dim CUPPR As String
                Dim CIGPR As String
                NumeroPR = ""
                DataPR = ""
                NumeroRigaPR = ""
                CUPPR = ""
                CIGPR = ""

                For K = 0 To DataGridView10.RowCount - 1
                    ' Rows of DataGridView10 are written as DatiRicezione blocks, with the same
                    ' layout and optional fields as the other reference groups.
                    If DataGridView10.Item(1, K).Value = Z Then
                        VarTesto &= NR & NR & NR & NR & "<DatiRicezione>" & vbNewLine
                        NumeroPR = DataGridView10.Item(3, K).Value
                        DataPR = DataGridView10.Item(4, K).Value
                        NumeroRigaPR = DataGridView10.Item(5, K).Value
                        CUPPR = DataGridView10.Item(6, K).Value
                        CIGPR = DataGridView10.Item(7, K).Value
                        For KK = 0 To DataGridView10.RowCount - 1
                            If DataGridView10.Item(3, KK).Value = NumeroPR Then
                                VarTesto &= NR & NR & NR & NR & NR & "<RiferimentoNumeroLinea>" & DataGridView10.Item(2, KK).Value & "</RiferimentoNumeroLinea>" & vbNewLine
                            End If
                        Next
                        VarTesto &= NR & NR & NR & NR & NR & "<IdDocumento>" & NumeroPR & "</IdDocumento>" & vbNewLine
                        VarTesto &= NR & NR & NR & NR & NR & "<Data>" & DataPR & "</Data>" & vbNewLine
                        If NumeroRigaPR <> "" Then
                            VarTesto &= NR & NR & NR & NR & NR & "<NumItem>" & NumeroRigaPR & "</NumItem>" & vbNewLine
                        End If
                        If CUPPR <> "" Then
                            VarTesto &= NR & NR & NR & NR & NR & "<CodiceCup>" & CUPPR & "</CodiceCup>" & vbNewLine
                        End If
                        If CIGPR <> "" Then
                            VarTesto &= NR & NR & NR & NR & NR & "<CodiceCIG>" & CIGPR & "</CodiceCIG>" & vbNewLine
                        End If
                        VarTesto &= NR & NR & NR & NR & "</DatiRicezione>" & vbNewLine
                    End If
                Next
            End If

            ' FATTURE COLLEGATE ******

            If DataGridView11.RowCount > 0 Then
                Dim NumeroFC As String
                Dim DataFC As String
                Dim NumeroRigaFC As String
                Dim CUPFC As String
                Dim CIGFC As String
                NumeroFC = ""
                DataFC = ""
                NumeroRigaFC = ""
                CUPFC = ""
                CIGFC = ""

                For K = 0 To DataGridView11.RowCount - 1
                    ' Linked invoices come from DataGridView11 and are written as
                    ' DatiFattureCollegate, with the same per-row block structure.
                    If DataGridView11.Item(1, K).Value = Z Then
                        VarTesto &= NR & NR & NR & NR & "<DatiFattureCollegate>" & vbNewLine
                        NumeroFC = DataGridView11.Item(3, K).Value
                        DataFC = DataGridView11.Item(4, K).Value
                        NumeroRigaFC = DataGridView11.Item(5, K).Value
                        CUPFC = DataGridView11.Item(6, K).Value
                        CIGFC = DataGridView11.Item(7, K).Value
                        For KK = 0 To DataGridView11.RowCount - 1
                            If DataGridView11.Item(3, KK).Value = NumeroFC Then
                                VarTesto &= NR & NR & NR & NR & NR & "<RiferimentoNumeroLinea>" & DataGridView11.Item(2, KK).Value & "</RiferimentoNumeroLinea>" & vbNewLine
                            End If
                        Next
                        VarTesto &= NR & NR & NR & NR & NR & "<IdDocumento>" & NumeroFC & "</IdDocumento>" & vbNewLine
                        VarTesto &= NR & NR & NR & NR & NR & "<Data>" & DataFC & "</Data>" & vbNewLine
                        If NumeroRigaFC <> "" Then
                            VarTesto &= NR & NR & NR & NR & NR & "<NumItem>" & NumeroRigaFC & "</NumItem>" & vbNewLine
                        End If
                        If CUPFC <> "" Then
                            VarTesto &= NR & NR & NR & NR & NR & "<CodiceCup>" & CUPFC & "</CodiceCup>" & vbNewLine
                        End If
                        If CIGFC <> "" Then
                            VarTesto &= NR & NR & NR & NR & NR & "<CodiceCIG>" & CIGFC & "</CodiceCIG>" & vbNewLine
                        End If
                        VarTesto &= NR & NR & NR & NR & "</DatiFattureCollegate>" & vbNewLine
                    End If
                Next
            End If

            ' DATI SAL ********
            If DataGridView12.RowCount > 0 Then
                For K = 0 To DataGridView12.RowCount - 1
                    ' Each matching row of DataGridView12 produces one DatiSAL holding only
                    ' RiferimentoFase from column 2.
                    If DataGridView12.Item(1, K).Value = Z Then
                        VarTesto &= NR & NR & NR & NR & "<DatiSAL>" & vbNewLine
                        VarTesto &= NR & NR & NR & NR & NR & "<RiferimentoFase>" & DataGridView12.Item(2, K).Value & "</RiferimentoFase>" & vbNewLine
                        VarTesto &= NR & NR & NR & NR & "</DatiSAL>" & vbNewLine
                    End If
                Next
            End If

            ' DATI DDT ********
            If DataGridView13.RowCount > 0 Then
                For K = 0 To DataGridView13.RowCount - 1
                    ' Each matching row of DataGridView13 produces one DatiDDT. Number, date and
                    ' line reference are written even when empty, and each row carries a single
                    ' RiferimentoNumeroLinea.
                    If DataGridView13.Item(1, K).Value = Z Then
                        VarTesto &= NR & NR & NR & NR & "<DatiDDT>" & vbNewLine
                        VarTesto &= NR & NR & NR & NR & NR & "<NumeroDDT>" & DataGridView13.Item(3, K).Value & "</NumeroDDT>" & vbNewLine
                        VarTesto &= NR & NR & NR & NR & NR & "<DataDDT>" & DataGridView13.Item(4, K).Value & "</DataDDT>" & vbNewLine
                        VarTesto &= NR & NR & NR & NR & NR & "<RiferimentoNumeroLinea>" & DataGridView13.Item(5, K).Value & "</RiferimentoNumeroLinea>" & vbNewLine
                        VarTesto &= NR & NR & NR & NR & "</DatiDDT>" & vbNewLine
                    End If
                Next
            End If

            ' DATI TRASPORTO **************

            If DataGridView14.RowCount > 0 Then
                For K = 0 To DataGridView14.RowCount - 1
                    ' Each matching row of DataGridView14 becomes one DatiTrasporto. The carrier's
                    ' IdFiscaleIVA is always written from columns 3 and 4; the remaining columns
                    ' from 5 to 28 are optional and each is added only when non-empty.
                    If DataGridView14.Item(1, K).Value = Z Then
                        VarTesto &= NR & NR & NR & NR & "<DatiTrasporto>" & vbNewLine
                        VarTesto &= NR & NR & NR & NR & NR & "<DatiAnagraficiVettore>" & vbNewLine
                        VarTesto &= NR & NR & NR & NR & NR & NR & "<IdFiscaleIVA>" & vbNewLine
                        VarTesto &= NR & NR & NR & NR & NR & NR & NR & "<IdPaese>" & DataGridView14.Item(3, K).Value & "</IdPaese>" & vbNewLine
                        VarTesto &= NR & NR & NR & NR & NR & NR & NR & "<IdCodice>" & DataGridView14.Item(4, K).Value & "</IdCodice>" & vbNewLine
                        VarTesto &= NR & NR & NR & NR & NR & NR & "</IdFiscaleIVA>" & vbNewLine
                        If DataGridView14.Item(5, K).Value <> "" Then
                            VarTesto &= NR & NR & NR & NR & NR & NR & "<CodiceFiscale>" & DataGridView14.Item(5, K).Value & "</CodiceFiscale>" & vbNewLine
                        End If
                        VarTesto &= NR & NR & NR & NR & NR & NR & "<Anagrafica>" & vbNewLine
                        ' A non-empty Denominazione in column 6 suppresses Nome and Cognome;
                        ' otherwise both are written from columns 7 and 8. Titolo and CodEORI are
                        ' checked separately in either case.
                        If DataGridView14.Item(6, K).Value <> "" Then
                            VarTesto &= NR & NR & NR & NR & NR & NR & "<Denominazione>" & DataGridView14.Item(6, K).Value & "</Denominazione>" & vbNewLine
                        Else
                            VarTesto &= NR & NR & NR & NR & NR & NR & "<Nome>" & DataGridView14.Item(7, K).Value & "</Nome>" & vbNewLine
                            VarTesto &= NR & NR & NR & NR & NR & NR & "<Cognome>" & DataGridView14.Item(8, K).Value & "</Cognome>" & vbNewLine
                        End If
                        If DataGridView14.Item(9, K).Value <> "" Then
                            VarTesto &= NR & NR & NR & NR & NR & NR & "<Titolo>" & DataGridView14.Item(9, K).Value & "</Titolo>" & vbNewLine
                        End If
                        If DataGridView14.Item(10, K).Value <> "" Then
                            VarTesto &= NR & NR & NR & NR & NR & NR & "<CodEORI>" & DataGridView14.Item(10, K).Value & "</CodEORI>" & vbNewLine
                        End If
                        VarTesto &= NR & NR & NR & NR & NR & NR & "</Anagrafica>" & vbNewLine
                        If DataGridView14.Item(11, K).Value <> "" Then
                            VarTesto &= NR & NR & NR & NR & NR & NR & "<NumeroLicenzaGuida>" & DataGridView14.Item(11, K).Value & "</NumeroLicenzaGuida>" & vbNewLine
                        End If
                        VarTesto &= NR & NR & NR & NR & NR & "</DatiAnagraficiVettore>" & vbNewLine
                        If DataGridView14.Item(12, K).Value <> "" Then
                            VarTesto &= NR & NR & NR & NR & NR & "<MezzoTrasporto>" & DataGridView14.Item(12, K).Value & "</MezzoTrasporto>" & vbNewLine
                        End If
                        If DataGridView14.Item(13, K).Value <> "" Then
                            VarTesto &= NR & NR & NR & NR & NR & "<CausaleTrasporto>" & DataGridView14.Item(13, K).Value & "</CausaleTrasporto>" & vbNewLine
                        End If
                        If DataGridView14.Item(14, K).Value <> "" Then
                            VarTesto &= NR & NR & NR & NR & NR & "<NumeroColli>" & DataGridView14.Item(14, K).Value & "</NumeroColli>" & vbNewLine
                        End If
                        If DataGridView14.Item(15, K).Value <> "" Then
                            VarTesto &= NR & NR & NR & NR & NR & "<Descrizione>" & DataGridView14.Item(15, K).Value & "</Descrizione>" & vbNewLine
                        End If
                        If DataGridView14.Item(16, K).Value <> "" Then
                            VarTesto &= NR & NR & NR & NR & NR & "<UnitaMisuraPeso>" & DataGridView14.Item(16, K).Value & "</UnitaMisuraPeso>" & vbNewLine
                        End If
                        If DataGridView14.Item(17, K).Value <> "" Then
                            VarTesto &= NR & NR & NR & NR & NR & "<PesoLordo>" & DataGridView14.Item(17, K).Value & "</PesoLordo>" & vbNewLine
                        End If
                        If DataGridView14.Item(18, K).Value <> "" Then
                            VarTesto &= NR & NR & NR & NR & NR & "<PesoNetto>" & DataGridView14.Item(18, K).Value & "</PesoNetto>" & vbNewLine
                        End If
                        If DataGridView14.Item(19, K).Value <> "" Then
                            VarTesto &= NR & NR & NR & NR & NR & "<DataOraRitiro>" & DataGridView14.Item(19, K).Value & "</DataOraRitiro>" & vbNewLine
                        End If
                        If DataGridView14.Item(20, K).Value <> "" Then
                            VarTesto &= NR & NR & NR & NR & NR & "<DataInizioTrasporto>" & DataGridView14.Item(20, K).Value & "</DataInizioTrasporto>" & vbNewLine
                        End If
                        If DataGridView14.Item(21, K).Value <> "" Then
                            ' A delivery term in column 21 also triggers the IndirizzoResa block
                            ' built from columns 22 to 27, in which only NumeroCivico is optional.
                            VarTesto &= NR & NR & NR & NR & NR & "<TipoResa>" & DataGridView14.Item(21, K).Value & "</TipoResa>" & vbNewLine
                            VarTesto &= NR & NR & NR & NR & NR & "<IndirizzoResa>"
                            VarTesto &= NR & NR & NR & NR & NR & NR & "<Indirizzo>" & DataGridView14.Item(22, K).Value & "</Indirizzo>" & vbNewLine
                            If DataGridView14.Item(23, K).Value <> "" Then
                                VarTesto &= NR & NR & NR & NR & NR & NR & "<NumeroCivico>" & DataGridView14.Item(23, K).Value & "</NumeroCivico>" & vbNewLine
                            End If
                            VarTesto &= NR & NR & NR & NR & NR & NR & "<CAP>" & DataGridView14.Item(24, K).Value & "</CAP>" & vbNewLine
                            VarTesto &= NR & NR & NR & NR & NR & NR & "<Comune>" & DataGridView14.Item(25, K).Value & "</Comune>" & vbNewLine
                            VarTesto &= NR & NR & NR & NR & NR & NR & "<Provincia>" & DataGridView14.Item(26, K).Value & "</Provincia>" & vbNewLine
                            VarTesto &= NR & NR & NR & NR & NR & NR & "<Nazione>" & DataGridView14.Item(27, K).Value & "</Nazione>" & vbNewLine
                            VarTesto &= NR & NR & NR & NR & NR & "</IndirizzoResa>"
                        End If
                        If DataGridView14.Item(28, K).Value <> "" Then
                            VarTesto &= NR & NR & NR & NR & NR & "<DataOraConsegna>" & DataGridView14.Item(28, K).Value & "</DataOraConsegna>" & vbNewLine
                        End If
                        VarTesto &= NR & NR & NR & NR & "</DatiTrasporto>" & vbNewLine
                    End If
                Next
            End If

            ' FATTURA PRINCIPALE

            If DataGridView15.RowCount > 0 Then
                For K = 0 To DataGridView15.RowCount - 1
                    ' The Exit For stops at the first matching row, so at most one
                    ' FatturaPrincipale is written per invoice, even if the grid holds several
                    ' rows for it.
                    If DataGridView15.Item(1, K).Value = Z Then
                        VarTesto &= NR & NR & NR & NR & "<FatturaPrincipale>" & vbNewLine
                        VarTesto &= NR & NR & NR & NR & NR & "<NumeroFatturaPrincipale>" & DataGridView15.Item(2, K).Value & "</NumeroFatturaPrincipale>" & vbNewLine
                        VarTesto &= NR & NR & NR & NR & NR & "<DataFatturaPrincipale>" & DataGridView15.Item(3, K).Value & "</DataFatturaPrincipale>" & vbNewLine
                        VarTesto &= NR & NR & NR & NR & "</FatturaPrincipale>" & vbNewLine
                        Exit For
                    End If
                Next
            End If


            'DATIBENI SERVIZI

            VarTesto &= NR & NR & "</DatiGenerali>" & vbNewLine

            ' DatiBeniServizi holds the detail lines first and then the VAT summaries. Both draw
            ' on DataGridView2 rows whose column 1 equals Z.
            VarTesto &= NR & NR & "<DatiBeniServizi>" & vbNewLine
            For K = 0 To DataGridView2.RowCount - 1
                ' Each matching line is written in grid order. Its column 3 line number is the key
                ' that joins it to article codes (DataGridView3), line discounts (DataGridView16)
                ' and other management data (DataGridView18).
                If DataGridView2.Item(1, K).Value = Z Then
                    VarTesto &= NR & NR & NR & "<DettaglioLinee>" & vbNewLine

                    VarTesto &= NR & NR & NR & NR & "<NumeroLinea>" & DataGridView2.Item(3, K).Value & "</NumeroLinea>" & vbNewLine
                    ' Descrizione is the only value here passed through SecurityElement.Escape, so
                    ' characters such as & and < in it become entities. Convert.ToString turns a
                    ' Nothing or DBNull cell into an empty string instead of failing.
                    VarTesto &= NR & NR & NR & NR & "<Descrizione>" & System.Security.SecurityElement.Escape(Convert.ToString(DataGridView2.Item(5, K).Value)) & "</Descrizione>" & vbNewLine
                    For I = 0 To DataGridView3.RowCount - 1
                        ' An article code belongs to a line when its column 1 matches the invoice
                        ' key and its column 2 matches the line number. Every such row adds a
                        ' separate CodiceArticolo.
                        If DataGridView3.Item(1, I).Value = Z And DataGridView3.Item(2, I).Value = DataGridView2.Item(3, K).Value Then
                            VarTesto &= NR & NR & NR & NR & "<CodiceArticolo>" & vbNewLine
                            VarTesto &= NR & NR & NR & NR & NR & "<CodiceTipo>" & DataGridView3.Item(3, I).Value & "</CodiceTipo>" & vbNewLine
                            VarTesto &= NR & NR & NR & NR & NR & "<CodiceValore>" & DataGridView3.Item(4, I).Value & "</CodiceValore>" & vbNewLine
                            VarTesto &= NR & NR & NR & NR & "</CodiceArticolo>" & vbNewLine
                        End If
                    Next
                    ' Quantita is written only when column 6 differs from 0.00. UnitaMisura is
                    ' nested under that test, so a unit without a quantity is never written.
                    If DataGridView2.Item(6, K).Value <> "0.00" Then
                        VarTesto &= NR & NR & NR & NR & "<Quantita>" & DataGridView2.Item(6, K).Value & "</Quantita>" & vbNewLine
                        If DataGridView2.Item(7, K).Value <> "" Then
                            VarTesto &= NR & NR & NR & NR & "<UnitaMisura>" & DataGridView2.Item(7, K).Value & "</UnitaMisura>" & vbNewLine
                        End If
                    End If
                    ' Period start and end dates are each omitted while they show the AAAA-MM-GG
                    ' placeholder, so one can appear without the other.
                    If DataGridView2.Item(8, K).Value <> "AAAA-MM-GG" Then
                        VarTesto &= NR & NR & NR & NR & "<DataInizioPeriodo>" & DataGridView2.Item(8, K).Value & "</DataInizioPeriodo>" & vbNewLine
                    End If
                    If DataGridView2.Item(9, K).Value <> "AAAA-MM-GG" Then
                        VarTesto &= NR & NR & NR & NR & "<DataFinePeriodo>" & DataGridView2.Item(9, K).Value & "</DataFinePeriodo>" & vbNewLine
                    End If

                    ' PrezzoUnitario is copied as stored. The total below is computed from column
                    ' 11, not from price times quantity.
                    VarTesto &= NR & NR & NR & NR & "<PrezzoUnitario>" & DataGridView2.Item(10, K).Value & "</PrezzoUnitario>" & vbNewLine

                    UNO = 0
                    ' PrezzoTotale starts from column 11 with its dot turned into a comma, because
                    ' the string arithmetic below is converted through the current culture. This
                    ' assumes a culture whose decimal separator is a comma.
                    ValoreTemp = DataGridView2.Item(11, K).Value.ToString.Replace(".", ",")

                    For I = 0 To DataGridView16.RowCount - 1
                        ' Each line discount for this invoice and line number is written and
                        ' folded into the running total: SC subtracts column 5, any other type
                        ' adds it. For example, 100.00 with an SC of 10.00 and a surcharge of 5.00
                        ' gives 95.
                        If DataGridView16.Item(1, I).Value = Z And DataGridView16.Item(2, I).Value = DataGridView2.Item(3, K).Value Then
                            VarTesto &= NR & NR & NR & NR & "<ScontoMaggiorazione>" & vbNewLine
                            UNO = 1
                            VarTesto &= NR & NR & NR & NR & NR & "<Tipo>" & DataGridView16.Item(3, I).Value & "</Tipo>" & vbNewLine
                            VarTesto &= NR & NR & NR & NR & NR & "<Percentuale>" & DataGridView16.Item(4, I).Value & "</Percentuale>" & vbNewLine
                            VarTesto &= NR & NR & NR & NR & NR & "<Importo>" & DataGridView16.Item(5, I).Value & "</Importo>" & vbNewLine
                            If DataGridView16.Item(3, I).Value = "SC" Then
                                ValoreTemp = ValoreTemp.ToString.Replace(".", ",") - (DataGridView16.Item(5, I).Value.ToString.Replace(".", ",") * 1)
                            Else
                                ValoreTemp = ValoreTemp.ToString.Replace(".", ",") + (DataGridView16.Item(5, I).Value.ToString.Replace(".", ",") * 1)
                            End If
                            VarTesto &= NR & NR & NR & NR & "</ScontoMaggiorazione>" & vbNewLine
                        End If
                    Next


                    UNO = 0
                    ValoreTemp = ValoreTemp


                    ' The running total is passed to NumeroConDecimali and its commas are turned
                    ' back into dots, so PrezzoTotale is written with a dot decimal separator.
                    VarTesto &= NR & NR & NR & NR & "<PrezzoTotale>" & NumeroConDecimali(ValoreTemp.ToString).ToString.Replace(",", ".") & "</PrezzoTotale>" & vbNewLine


                    ' AliquotaIVA comes from column 12. Natura is added only when that text is
                    ' exactly 0.00, and Ritenuta and RiferimentoAmministrazione only when their
                    ' columns are non-empty.
                    VarTesto &= NR & NR & NR & NR & "<AliquotaIVA>" & DataGridView2.Item(12, K).Value & "</AliquotaIVA>" & vbNewLine
                    If DataGridView2.Item(13, K).Value <> "" Then
                        VarTesto &= NR & NR & NR & NR & "<Ritenuta>" & DataGridView2.Item(13, K).Value & "</Ritenuta>" & vbNewLine
                    End If

                    If DataGridView2.Item(12, K).Value = "0.00" Then
                        VarTesto &= NR & NR & NR & NR & "<Natura>" & DataGridView2.Item(14, K).Value & "</Natura>" & vbNewLine
                    End If
                    If DataGridView2.Item(15, K).Value <> "" Then
                        VarTesto &= NR & NR & NR & NR & "<RiferimentoAmministrazione>" & DataGridView2.Item(15, K).Value & "</RiferimentoAmministrazione>" & vbNewLine
                    End If

                    If DataGridView18.RowCount > 0 Then
                        For I = 0 To DataGridView18.RowCount - 1
                            ' Each matching DataGridView18 row adds an AltriDatiGestionali block
                            ' after the line's other fields. RiferimentoNumero is dropped at 0.00,
                            ' and RiferimentoData while it shows the placeholder.
                            If DataGridView18.Item(1, I).Value = Z And DataGridView18.Item(2, I).Value = DataGridView2.Item(3, K).Value Then
                                VarTesto &= NR & NR & NR & NR & "<AltriDatiGestionali>" & vbNewLine
                                VarTesto &= NR & NR & NR & NR & NR & "<TipoDato>" & DataGridView18.Item(3, I).Value & "</TipoDato>" & vbNewLine
                                If DataGridView18.Item(4, I).Value <> "" Then
                                    VarTesto &= NR & NR & NR & NR & NR & "<RiferimentoTesto>" & DataGridView18.Item(4, I).Value & "</RiferimentoTesto>" & vbNewLine
                                End If
                                If DataGridView18.Item(5, I).Value <> "0.00" Then
                                    VarTesto &= NR & NR & NR & NR & NR & "<RiferimentoNumero>" & DataGridView18.Item(5, I).Value & "</RiferimentoNumero>" & vbNewLine
                                End If
                                If DataGridView18.Item(6, I).Value <> "AAAA-MM-GG" Then
                                    VarTesto &= NR & NR & NR & NR & NR & "<RiferimentoData>" & DataGridView18.Item(6, I).Value & "</RiferimentoData>" & vbNewLine
                                End If
                                VarTesto &= NR & NR & NR & NR & "</AltriDatiGestionali>" & vbNewLine
                            End If
                        Next
                    End If
                    VarTesto &= NR & NR & NR & "</DettaglioLinee>" & vbNewLine
                End If
            Next

            'RIGO TOTALI **********

            Dim ALIQUOTA As Double
            ALIQUOTA = 0
            Dim AliquotaCassa As String = ""
            ' The summary is computed only when DataGridView2 has rows. With an empty grid,
            ' DatiBeniServizi holds no DatiRiepilogo at all.
            If DataGridView2.RowCount > 0 Then

                ' The connection is opened before the Try block. The Finally at its end closes it,
                ' even when a query throws. With no Catch, the exception still propagates out of
                ' this method and the text is not stored.
                If objConnectionFTPA.State = ConnectionState.Closed Then objConnectionFTPA.Open()
                Try

                Dim Stato As Object
                Dim condatainizialeriga As OleDb.OleDbCommand
                Dim condatainizialeriga1 As OleDb.OleDbCommand
                Dim intRecord As OleDb.OleDbDataAdapter
                Dim intRecordRiga As OleDb.OleDbDataAdapter
                Dim objRDatainizialeriga As OleDb.OleDbDataReader
                Dim rc As Integer
                Dim Annullaricevuta As OleDb.OleDbCommand

                'cancello tutto
                Stato = "DELETE * FROM DatiRiepilogoLinee"
                ' The scratch table is emptied at the start of each invoice's summary, so totals
                ' of one body never mix with those of the next.
                Annullaricevuta = New OleDb.OleDbCommand(Stato, objConnectionFTPA)
                intRecord = Annullaricevuta.ExecuteScalar

                ' Each line of the current invoice inserts one row into DatiRiepilogoLinee. Its
                ' IVA value comes from column 16, and the summary queries further down group on
                ' that column.
                For K12 = 0 To DataGridView2.RowCount - 1
                    rc = 0
                    If DataGridView2.Item(1, K12).Value = Z Then
                        Dim NumberArrotondamento As Double = 0
                        ' Column 20 is parsed with CDbl after its dot is turned into a comma,
                        ' which again assumes a comma decimal separator in the current culture.
                        Dim ValoreRiga As Double = CDbl(DataGridView2.Item(20, K12).Value.ToString.Replace(".", ","))
                        Dim NumberImponibile As Double = 0
                        ' Discounts on the line are applied as in PrezzoTotale above. rc becomes
                        ' non-zero as soon as any discount matches, which selects the recomputed
                        ' branch for the insert.
                        For Cont = 0 To DataGridView16.RowCount - 1
                            If DataGridView2.Item(1, K12).Value = DataGridView16.Item(1, Cont).Value And DataGridView2.Item(3, K12).Value = DataGridView16.Item(2, Cont).Value Then
                                NumberArrotondamento = CDbl(DataGridView16.Item(5, Cont).Value.ToString.Replace(".", ","))
                                If DataGridView16.Item(3, Cont).Value = "SC" Then
                                    rc = 1
                                    ValoreRiga -= NumberArrotondamento
                                Else
                                    rc = 2
                                    ValoreRiga += NumberArrotondamento
                                End If
                            End If
                        Next
                        ' The last cassa row of this invoice wins. Its column 3 goes into ALIQUOTA
                        ' and its column 6 rate text into AliquotaCassa. ALIQUOTA is then divided
                        ' by 100 once per processed line.
                        For KK = 0 To DataGridView5.RowCount - 1
                            If DataGridView2.Item(1, K12).Value = DataGridView5.Item(1, KK).Value Then
                                ALIQUOTA = DataGridView5.Item(3, KK).Value
                                AliquotaCassa = DataGridView5.Item(6, KK).Value.ToString
                            End If
                        Next
                        ALIQUOTA /= 100
                        '************************** MIO
                        Stato = "INSERT INTO DatiRiepilogoLinee (ID_Riga,ID_Fattura,NumLinea,IVA,Natura,SpeseAccessorie,Arrotondamento,Imponibile,Imposta,EsigibilitaIVA,RifNormativa) VALUES "
                        ' With discounts, Imponibile is the adjusted line value and Imposta that
                        ' value times the column 12 rate over 100. For example, 200 with an SC of
                        ' 20 at rate 22 stores 180 and 39.6. Without discounts, columns 20 and 21
                        ' are inserted as stored.
                        If rc <> 0 Then
                            Dim Imponibileai As String = NumeroConDecimali(ValoreRiga.ToString.Replace(",", "."))
                            NumberImponibile = ValoreRiga / 100 * CDbl(DataGridView2.Item(12, K12).Value.ToString.Replace(".", ","))
                            Dim Impostaai As String = NumeroConDecimali(NumberImponibile.ToString.Replace(",", "."))
                            ' Text columns are quoted with apostrophes doubled. Numeric columns
                            ' are concatenated bare, so they must already use a dot decimal
                            ' separator, which is why the computed values are converted back to
                            ' dots before the insert.
                            Stato &= "(" & DataGridView2.Item(0, K12).Value & "," & DataGridView2.Item(1, K12).Value & "," & DataGridView2.Item(3, K12).Value & "," & DataGridView2.Item(16, K12).Value & ",'" & DataGridView2.Item(17, K12).Value.ToString.Replace("'", "''") & "'," & DataGridView2.Item(18, K12).Value & "," & DataGridView2.Item(19, K12).Value & "," & Imponibileai & "," & Impostaai & ",'" & DataGridView2.Item(22, K12).Value.ToString.Replace("'", "''") & "','" & DataGridView2.Item(23, K12).Value.ToString.Replace("'", "''") & "')"
                        Else
                            Stato &= "(" & DataGridView2.Item(0, K12).Value & "," & DataGridView2.Item(1, K12).Value & "," & DataGridView2.Item(3, K12).Value & "," & DataGridView2.Item(16, K12).Value & ",'" & DataGridView2.Item(17, K12).Value.ToString.Replace("'", "''") & "'," & DataGridView2.Item(18, K12).Value & "," & DataGridView2.Item(19, K12).Value & "," & DataGridView2.Item(20, K12).Value & "," & DataGridView2.Item(21, K12).Value & ",'" & DataGridView2.Item(22, K12).Value.ToString.Replace("'", "''") & "','" & DataGridView2.Item(23, K12).Value.ToString.Replace("'", "''") & "')"
                        End If

                        condatainizialeriga = New OleDb.OleDbCommand(Stato, objConnectionFTPA)
                        intRecordRiga = condatainizialeriga.ExecuteScalar
                        rc = 0
                    End If
                Next


                Stato = "SELECT count(*) FROM DatiRiepilogoLinee"
                condatainizialeriga1 = New OleDb.OleDbCommand(Stato, objConnectionFTPA)
                objRDatainizialeriga = condatainizialeriga1.ExecuteReader()
                objRDatainizialeriga.Read()
                ' The row count guards the whole summary. When no line of this invoice was
                ' inserted, no DatiRiepilogo is written.
                Dim NumeroRigheDATI As Integer = objRDatainizialeriga(0)
                objRDatainizialeriga.Close()
                Dim condatainizialeriga100 As OleDb.OleDbCommand
                Dim objRDatainizialeriga100 As OleDb.OleDbDataReader
                Dim ConteggioIVA As Integer
                Dim condatainizialeriga101 As OleDb.OleDbCommand
                Dim objRDatainizialeriga101 As OleDb.OleDbDataReader
                Dim ConteggioIVA0 As Integer
                Dim condatainizialeriga102 As OleDb.OleDbCommand
                Dim objRDatainizialeriga102 As OleDb.OleDbDataReader
                Dim comSomme As OleDb.OleDbCommand
                Dim objRSomme As OleDb.OleDbDataReader
                Dim comEsigibilita As OleDb.OleDbCommand
                Dim objREsigibilita As OleDb.OleDbDataReader
                Dim comContaNatura As OleDb.OleDbCommand
                Dim objRContaNatura As OleDb.OleDbDataReader
                Dim comNatura As OleDb.OleDbCommand
                Dim objRNatura As OleDb.OleDbDataReader
                Dim comSommeNatura As OleDb.OleDbCommand
                Dim objRSommeNatura As OleDb.OleDbDataReader
                Dim comEsigibilitaNatura As OleDb.OleDbCommand
                Dim objREsigibilitaNatura As OleDb.OleDbDataReader
                If NumeroRigheDATI > 0 Then
                    ' The number of distinct rates is counted through a subquery. That count
                    ' becomes the bound of the loop that reads the distinct-rate reader below.
                    Stato = "SELECT count(*) FROM (Select distinct(IVA) FROM DatiRiepilogoLinee)"
                    condatainizialeriga100 = New OleDb.OleDbCommand(Stato, objConnectionFTPA)
                    objRDatainizialeriga100 = condatainizialeriga100.ExecuteReader()
                    objRDatainizialeriga100.Read()
                    ConteggioIVA = objRDatainizialeriga100(0)
                    objRDatainizialeriga100.Close()

                    ' CONTEGGIO IVA=0
                    Stato = "SELECT count(*) FROM DatiRiepilogoLinee WHERE IVA=0"
                    condatainizialeriga101 = New OleDb.OleDbCommand(Stato, objConnectionFTPA)
                    objRDatainizialeriga101 = condatainizialeriga101.ExecuteReader()
                    objRDatainizialeriga101.Read()
                    ' ConteggioIVA0 counts the zero-rate rows. It decides whether the zero-rate
                    ' branch looks up Natura groups at all.
                    ConteggioIVA0 = objRDatainizialeriga101(0)
                    objRDatainizialeriga101.Close()

                    Stato = "SELECT distinct(IVA) FROM DatiRiepilogoLinee"
                    condatainizialeriga102 = New OleDb.OleDbCommand(Stato, objConnectionFTPA)
                    objRDatainizialeriga102 = condatainizialeriga102.ExecuteReader()
                    ' One DatiRiepilogo is opened per distinct rate, and the reader is advanced by
                    ' one row at the start of each pass. The loop bound comes from the separate
                    ' count query above.
                    For KKV As Integer = 0 To ConteggioIVA - 1
                        VarTesto &= NR & NR & NR & "<DatiRiepilogo>" & vbNewLine
                        objRDatainizialeriga102.Read()
                        ' For a non-zero rate, the sums are read for that rate. ImponibileImporto
                        ' is the sum of Imponibile plus the cassa amount when that rate matches,
                        ' and Imposta is recomputed from it rather than summed. For example, 180
                        ' at rate 22 with no cassa gives 39.6 before NumeroConDecimali.
                        If objRDatainizialeriga102(0) <> 0 Then
                            Stato = "SELECT SUM(SpeseAccessorie),SUM(Arrotondamento),SUM(Imponibile),SUM(Imposta) FROM DatiRiepilogoLinee WHERE IVA=" & objRDatainizialeriga102(0)
                            comSomme = New OleDb.OleDbCommand(Stato, objConnectionFTPA)
                            objRSomme = comSomme.ExecuteReader()
                            objRSomme.Read()
                            VarTesto &= NR & NR & NR & NR & "<AliquotaIVA>" & NumeroConDecimali(objRDatainizialeriga102(0)) & "</AliquotaIVA>" & vbNewLine
                            ' SpeseAccessorie and Arrotondamento are dropped when their formatted
                            ' sums equal 0.00.
                            If NumeroConDecimali(objRSomme(0)) <> "0.00" Then
                                VarTesto &= NR & NR & NR & NR & "<SpeseAccessorie>" & NumeroConDecimali(objRSomme(0)) & "</SpeseAccessorie>" & vbNewLine
                            End If
                            If NumeroConDecimali(objRSomme(1)) <> "0.00" Then
                                VarTesto &= NR & NR & NR & NR & "<Arrotondamento>" & NumeroConDecimali(objRSomme(1)) & "</Arrotondamento>" & vbNewLine
                            End If
                            Dim AliquotaRiga As Double = 0
                            ' The cassa amount held in ALIQUOTA is added only to the summary whose
                            ' rate text, once formatted, equals the formatted cassa rate
                            ' AliquotaCassa. Every other rate gets zero added.
                            If NumeroConDecimali(objRDatainizialeriga102(0)) = NumeroConDecimali(AliquotaCassa) Then AliquotaRiga = ALIQUOTA
                            VarTesto &= NR & NR & NR & NR & "<ImponibileImporto>" & NumeroConDecimali(objRSomme(2) + AliquotaRiga) & "</ImponibileImporto>" & vbNewLine
                            VarTesto &= NR & NR & NR & NR & "<Imposta>" & NumeroConDecimali(((objRSomme(2) + AliquotaRiga) / 100) * objRDatainizialeriga102(0)) & "</Imposta>" & vbNewLine
                            ' EsigibilitaIVA and RiferimentoNormativo are taken from the first row
                            ' returned for this rate. Differing values on other lines of the same
                            ' rate are not written.
                            Stato = "SELECT EsigibilitaIVA,RifNormativa FROM DatiRiepilogoLinee WHERE IVA=" & objRDatainizialeriga102(0)
                            comEsigibilita = New OleDb.OleDbCommand(Stato, objConnectionFTPA)
                            objREsigibilita = comEsigibilita.ExecuteReader()
                            objREsigibilita.Read()
                            If objREsigibilita(0) <> "" Then
                                VarTesto &= NR & NR & NR & NR & "<EsigibilitaIVA>" & objREsigibilita(0) & "</EsigibilitaIVA>" & vbNewLine
                            End If
                            If objREsigibilita(1) <> "" Then
                                VarTesto &= NR & NR & NR & NR & "<RiferimentoNormativo>" & objREsigibilita(1) & "</RiferimentoNormativo>" & vbNewLine
                            End If
                            objREsigibilita.Close()
                            objRSomme.Close()

                        Else
                            ' Zero-rate lines are split by Natura. Each distinct Natura writes its
                            ' own AliquotaIVA 0.00, Natura, sums, esigibilita and normative
                            ' reference, all within the DatiRiepilogo opened for this rate.
                            If ConteggioIVA0 > 0 Then
                                ' PRENDO X OGNI NATURA
                                Stato = "SELECT count(*) FROM (Select distinct(Natura) FROM DatiRiepilogoLinee WHERE IVA=0)"
                                comContaNatura = New OleDb.OleDbCommand(Stato, objConnectionFTPA)
                                objRContaNatura = comContaNatura.ExecuteReader()
                                objRContaNatura.Read()
                                Dim ConteggioNatura As Integer = objRContaNatura(0)
                                objRContaNatura.Close()

                                Stato = "SELECT distinct(Natura) FROM DatiRiepilogoLinee WHERE IVA=0"
                                comNatura = New OleDb.OleDbCommand(Stato, objConnectionFTPA)
                                objRNatura = comNatura.ExecuteReader()
                                For KKV2 As Integer = 0 To ConteggioNatura - 1
                                    objRNatura.Read()
                                    ' Apostrophes in the Natura value are doubled before it is
                                    ' placed in the WHERE text, matching the quoting used for the
                                    ' insert.
                                    Stato = "SELECT SUM(SpeseAccessorie),SUM(Arrotondamento),SUM(Imponibile),SUM(Imposta) FROM DatiRiepilogoLinee WHERE IVA=0 AND Natura='" & objRNatura(0).ToString.Replace("'", "''") & "'"
                                    comSommeNatura = New OleDb.OleDbCommand(Stato, objConnectionFTPA)
                                    objRSommeNatura = comSommeNatura.ExecuteReader()
                                    objRSommeNatura.Read()
                                    VarTesto &= NR & NR & NR & NR & "<AliquotaIVA>0.00</AliquotaIVA>" & vbNewLine
                                    VarTesto &= NR & NR & NR & NR & "<Natura>" & objRNatura(0) & "</Natura>" & vbNewLine
                                    If NumeroConDecimali(objRSommeNatura(0)) <> "0.00" Then
                                        VarTesto &= NR & NR & NR & NR & "<SpeseAccessorie>" & NumeroConDecimali(objRSommeNatura(0)) & "</SpeseAccessorie>" & vbNewLine
                                    End If
                                    If NumeroConDecimali(objRSommeNatura(1)) <> "0.00" Then
                                        VarTesto &= NR & NR & NR & NR & "<Arrotondamento>" & NumeroConDecimali(objRSommeNatura(1)) & "</Arrotondamento>" & vbNewLine
                                    End If
                                    VarTesto &= NR & NR & NR & NR & "<ImponibileImporto>" & NumeroConDecimali(objRSommeNatura(2)) & "</ImponibileImporto>" & vbNewLine
                                    VarTesto &= NR & NR & NR & NR & "<Imposta>" & NumeroConDecimali((objRSommeNatura(3) - ((ALIQUOTA / 100) * objRDatainizialeriga102(0))) / 10000) & "</Imposta>" & vbNewLine
                                    ' As for the non-zero rates, esigibilita and the normative
                                    ' reference come from the first row of this Natura group.
                                    Stato = "SELECT EsigibilitaIVA,RifNormativa FROM DatiRiepilogoLinee WHERE IVA=0 AND Natura='" & objRNatura(0).ToString.Replace("'", "''") & "'"
                                    comEsigibilitaNatura = New OleDb.OleDbCommand(Stato, objConnectionFTPA)
                                    objREsigibilitaNatura = comEsigibilitaNatura.ExecuteReader()
                                    objREsigibilitaNatura.Read()
                                    If objREsigibilitaNatura(0) <> "" Then
                                        VarTesto &= NR & NR & NR & NR & "<EsigibilitaIVA>" & objREsigibilitaNatura(0) & "</EsigibilitaIVA>" & vbNewLine
                                    End If
                                    If objREsigibilitaNatura(1) <> "" Then
                                        VarTesto &= NR & NR & NR & NR & "<RiferimentoNormativo>" & objREsigibilitaNatura(1) & "</RiferimentoNormativo>" & vbNewLine
                                    End If
                                    objREsigibilitaNatura.Close()
                                    objRSommeNatura.Close()
                                Next
                                objRNatura.Close()
                            End If
                        End If


                        VarTesto &= NR & NR & NR & "</DatiRiepilogo>" & vbNewLine
                    Next
                    objRDatainizialeriga102.Close()
                End If
                '************************** MIO
                Finally
                ' The connection is closed only if it is still open, so the Finally block is a
                ' no-op when an earlier failure has already left it closed.
                If objConnectionFTPA.State = ConnectionState.Open Then objConnectionFTPA.Close()
                End Try
            End If

            ' DatiBeniServizi closes after the summaries. The vehicle, payment and attachment
            ' sections that follow sit directly under the body.
            VarTesto &= NR & NR & "</DatiBeniServizi>" & vbNewLine

            ' DATI VEICOLI ********

            If DataGridView19.RowCount > 0 Then
                For K = 0 To DataGridView19.RowCount - 1
                    ' Each matching DataGridView19 row adds a DatiVeicoli with its date and
                    ' distance, written unchanged.
                    If DataGridView19.Item(1, K).Value = Z Then
                        VarTesto &= NR & NR & "<DatiVeicoli>" & vbNewLine
                        VarTesto &= NR & NR & NR & "<Data>" & DataGridView19.Item(2, K).Value & "</Data>" & vbNewLine
                        VarTesto &= NR & NR & NR & "<TotalePercorso>" & DataGridView19.Item(3, K).Value & "</TotalePercorso>" & vbNewLine
                        VarTesto &= NR & NR & "</DatiVeicoli>" & vbNewLine
                    End If
                Next
            End If

            ' DATI PAGAMENTO **********

            If DataGridView21.RowCount > 0 Then
                For K = 0 To DataGridView21.RowCount - 1
                    ' Only the first payment row of this invoice is written, because of the Exit
                    ' For at the end of the block. Each DatiPagamento therefore holds exactly one
                    ' DettaglioPagamento.
                    If DataGridView21.Item(1, K).Value = Z Then
                        VarTesto &= NR & NR & "<DatiPagamento>" & vbNewLine
                        VarTesto &= NR & NR & NR & "<CondizioniPagamento>" & DataGridView21.Item(2, K).Value & "</CondizioniPagamento>" & vbNewLine
                        VarTesto &= NR & NR & NR & "<DettaglioPagamento>" & vbNewLine
                        If DataGridView21.Item(3, K).Value <> "" Then
                            VarTesto &= NR & NR & NR & NR & "<Beneficiario>" & DataGridView21.Item(3, K).Value & "</Beneficiario>" & vbNewLine
                        End If
                        VarTesto &= NR & NR & NR & NR & "<ModalitaPagamento>" & DataGridView21.Item(4, K).Value & "</ModalitaPagamento>" & vbNewLine
                        ' The payment dates are omitted while they show the placeholder.
                        ' GiorniTerminiPagamento is omitted when the text is exactly 0.
                        If DataGridView21.Item(5, K).Value <> "AAAA-MM-GG" Then
                            VarTesto &= NR & NR & NR & "<DataRiferimentoTerminiPagamento>" & DataGridView21.Item(5, K).Value & "</DataRiferimentoTerminiPagamento>" & vbNewLine
                        End If
                        If DataGridView21.Item(6, K).Value <> "0" Then
                            VarTesto &= NR & NR & NR & NR & "<GiorniTerminiPagamento>" & DataGridView21.Item(6, K).Value & "</GiorniTerminiPagamento>" & vbNewLine
                        End If
                        ' For the due date, the placeholder is removed before the emptiness test,
                        ' so both an empty cell and an untouched placeholder skip the element.
                        If DataGridView21.Item(7, K).Value.ToString.Replace("AAAA-MM-GG", "") <> "" Then
                            VarTesto &= NR & NR & NR & NR & "<DataScadenzaPagamento>" & DataGridView21.Item(7, K).Value & "</DataScadenzaPagamento>" & vbNewLine
                        End If
                        ' The payment amount has its commas turned into dots so the decimal
                        ' separator in the XML is a dot, whatever the stored form.
                        VarTesto &= NR & NR & NR & NR & "<ImportoPagamento>" & DataGridView21.Item(8, K).Value.ToString.Replace(",", ".") & "</ImportoPagamento>" & vbNewLine
                        If DataGridView21.Item(9, K).Value <> "" Then
                            VarTesto &= NR & NR & NR & NR & "<CodUfficioPostale>" & DataGridView21.Item(9, K).Value & "</CodUfficioPostale>" & vbNewLine
                        End If
                        ' The four receipt fields are considered only when the payment method is
                        ' neither MP01 nor MP16. Even then, each is added only when filled.
                        If DataGridView21.Item(4, K).Value <> "MP01" And DataGridView21.Item(4, K).Value <> "MP16" Then
                            If DataGridView21.Item(10, K).Value <> "" Then
                                VarTesto &= NR & NR & NR & NR & "<CognomeQuietanza>" & DataGridView21.Item(10, K).Value & "</CognomeQuietanza>" & vbNewLine
                            End If
                            If DataGridView21.Item(11, K).Value <> "" Then
                                VarTesto &= NR & NR & NR & NR & "<NomeQuietanza>" & DataGridView21.Item(11, K).Value & "</NomeQuietanza>" & vbNewLine
                            End If
                            If DataGridView21.Item(12, K).Value <> "" Then
                                VarTesto &= NR & NR & NR & NR & "<CFquietanza>" & DataGridView21.Item(12, K).Value & "</CFquietanza>" & vbNewLine
                            End If
                            If DataGridView21.Item(13, K).Value <> "" Then
                                VarTesto &= NR & NR & NR & NR & "<TitoloQuietanza>" & DataGridView21.Item(13, K).Value & "</TitoloQuietanza>" & vbNewLine
                            End If
                        End If
                        If DataGridView21.Item(14, K).Value <> "" Then
                            VarTesto &= NR & NR & NR & NR & "<IstitutoFinanziario>" & DataGridView21.Item(14, K).Value & "</IstitutoFinanziario>" & vbNewLine
                        End If
                        If DataGridView21.Item(15, K).Value <> "" Then
                            VarTesto &= NR & NR & NR & NR & "<IBAN>" & DataGridView21.Item(15, K).Value & "</IBAN>" & vbNewLine
                        End If
                        If DataGridView21.Item(16, K).Value <> "" Then
                            VarTesto &= NR & NR & NR & NR & "<ABI>" & DataGridView21.Item(16, K).Value & "</ABI>" & vbNewLine
                        End If
                        If DataGridView21.Item(17, K).Value <> "" Then
                            VarTesto &= NR & NR & NR & NR & "<CAB>" & DataGridView21.Item(17, K).Value & "</CAB>" & vbNewLine
                        End If
                        If DataGridView21.Item(18, K).Value <> "" Then
                            VarTesto &= NR & NR & NR & NR & "<BIC>" & DataGridView21.Item(18, K).Value & "</BIC>" & vbNewLine
                        End If
                        ' The early-payment discount and the late-payment penalty are skipped at
                        ' 0.00, and their dates while they show the placeholder.
                        If DataGridView21.Item(19, K).Value <> "0.00" Then
                            VarTesto &= NR & NR & NR & NR & "<ScontoPagamentoAnticipato>" & DataGridView21.Item(19, K).Value & "</ScontoPagamentoAnticipato>" & vbNewLine
                        End If
                        If DataGridView21.Item(20, K).Value <> "AAAA-MM-GG" Then
                            VarTesto &= NR & NR & NR & NR & "<DataLimitePagamentoAnticipato>" & DataGridView21.Item(20, K).Value & "</DataLimitePagamentoAnticipato>" & vbNewLine
                        End If
                        If DataGridView21.Item(21, K).Value <> "0.00" Then
                            VarTesto &= NR & NR & NR & NR & "<PenalitaPagamentiRitardati>" & DataGridView21.Item(21, K).Value & "</PenalitaPagamentiRitardati>" & vbNewLine
                        End If
                        If DataGridView21.Item(22, K).Value <> "AAAA-MM-GG" Then
                            VarTesto &= NR & NR & NR & NR & "<DataDecorrenzaPenale>" & DataGridView21.Item(22, K).Value & "</DataDecorrenzaPenale>" & vbNewLine
                        End If
                        If DataGridView21.Item(23, K).Value <> "" Then
                            VarTesto &= NR & NR & NR & NR & "<CodicePagamento>" & DataGridView21.Item(23, K).Value & "</CodicePagamento>" & vbNewLine
                        End If
                        VarTesto &= NR & NR & NR & "</DettaglioPagamento>" & vbNewLine
                        VarTesto &= NR & NR & "</DatiPagamento>" & vbNewLine
                        Exit For
                    End If
                Next
            End If

            ' ALLEGATI ********

            If DataGridView22.RowCount > 0 Then
                For K = 0 To DataGridView22.RowCount - 1
                    ' Each matching DataGridView22 row becomes one Allegati element. The
                    ' attachment payload in column 2 is written as stored, after the optional
                    ' format and description.
                    If DataGridView22.Item(1, K).Value = Z Then
                        VarTesto &= NR & NR & "<Allegati>" & vbNewLine
                        VarTesto &= NR & NR & NR & "<NomeAttachment>" & DataGridView22.Item(3, K).Value & "</NomeAttachment>" & vbNewLine
                        VarTesto &= NR & NR & NR & "<AlgoritmoCompressione>" & DataGridView22.Item(4, K).Value & "</AlgoritmoCompressione>" & vbNewLine
                        If DataGridView22.Item(5, K).Value <> "" Then
                            VarTesto &= NR & NR & NR & "<FormatoAttachment>" & DataGridView22.Item(5, K).Value & "</FormatoAttachment>" & vbNewLine
                        End If
                        If DataGridView22.Item(6, K).Value <> "" Then
                            VarTesto &= NR & NR & NR & "<DescrizioneAttachment>" & DataGridView22.Item(6, K).Value & "</DescrizioneAttachment>" & vbNewLine
                        End If
                        VarTesto &= NR & NR & NR & "<Attachment>" & DataGridView22.Item(2, K).Value & "</Attachment>" & vbNewLine
                        VarTesto &= NR & NR & "</Allegati>" & vbNewLine
                    End If
                Next
            End If

            ' The body closes here. The next loop pass starts a new body for the following
            ' DataGridView1 row with a new Z.
            VarTesto &= NR & "</FatturaElettronicaBody>" & vbNewLine

        Next

        ' TAG FINALE
        VarTesto &= "</p:FatturaElettronica>" & vbNewLine

        ' The check runs after the full text has been built. When Principale.TextBox7 is not SI,
        ' the generated XML is discarded and replaced by a fixed notice.
        If Principale.TextBox7.Text <> "SI" Then VarTesto = "Funzione possibile solo con" & vbNewLine & "l'acquisto del modulo" & vbNewLine & """Fatturazione Plus""."

        ' VARTextbox172 is the only output of the method. The caller reads the preview text from
        ' it, and nothing is saved or returned here.
        VARTextbox172 = VarTesto


    End Sub


End Class
