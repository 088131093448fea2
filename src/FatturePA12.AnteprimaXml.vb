' Builds a preview of an electronic invoice as one indented XML string, in the FatturaElettronica
' layout with version FPA12, from the values on this form. The header comes once from text boxes,
' radio buttons, check boxes and the VARCombobox fields. Each row of DataGridView1 then becomes
' one FatturaElettronicaBody, and every child grid is tied to that row by its column 1. VAT
' summaries are built by emptying the DatiRiepilogoLinee table through objConnectionFTPA,
' inserting the current invoice's lines and grouping them with SQL, so that step needs the
' database and runs once per invoice. The finished text is left in VARTextbox172, and nothing is
' written to disk here.
Imports System.Text
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop
Partial Public Class FatturePA12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The whole document is built up in VARText by string concatenation, top to bottom, in the
    ''' element order the schema expects, so moving a block moves its elements in the output. The
    ''' method reads only the form's controls, its grids and the shared connection. Its only output
    ''' is the assignment to VARTextbox172 at the end. There is a Finally but no Catch, so a
    ''' database error escapes before that assignment and leaves VARTextbox172 as it was.
    ''' </summary>
    Private Sub VisualizzazioneXML()
        Dim VARText As String
        Dim VARConta2, ArticoliFattura As Integer
        Dim VARTab As String
        ' VARConta2 holds the id of the invoice being written. It is set again for each
        ' DataGridView1 row, so these starting values only matter before the loop.
        VARConta2 = 0
        VARText = ""
        ' VARTab is a single tab. The header uses it and the body writes vbTab directly; both give
        ' the same indentation, which only affects how the preview looks.
        VARTab = vbTab
        ' Chr(34) supplies the double quotes around attribute values, because the literal is built
        ' from pieces instead of using doubled quotes.
        VARText = "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & "?>" & vbNewLine
        ' This writes the root element with its xsi, p and ds namespace declarations and versione
        ' FPA12. The vbNewLine inside the schemaLocation value puts a line break between the
        ' namespace and the schema file name, which XML treats as ordinary separating whitespace.
        ' The root declares no default namespace, so every later unprefixed element is in no
        ' namespace.
        VARText = VARText & "<p:FatturaElettronica xsi:schemaLocation=" & Chr(34) & "http://ivaservizi.agenziaentrate.gov.it/docs/xsd/fatture/v1.2" & vbNewLine & "fatturaordinaria_v1.2.xsd " & Chr(34) & " xmlns:xsi=" & Chr(34) & "http://www.w3.org/2001/XMLSchema-instance" & Chr(34) & vbNewLine & "xmlns:p=" & Chr(34) & "http://ivaservizi.agenziaentrate.gov.it/docs/xsd/fatture/v1.2" & Chr(34) & vbNewLine & "xmlns:ds=" & Chr(34) & "http://www.w3.org/2000/09/xmldsig#" & Chr(34) & " versione=" & Chr(34) & "FPA12" & Chr(34) & ">" & vbNewLine

        VARText = VARText & VARTab & "<FatturaElettronicaHeader>" & vbNewLine
        VARText = VARText & VARTab & VARTab & "<DatiTrasmissione>" & vbNewLine
        VARText = VARText & VARTab & VARTab & VARTab & "<IdTrasmittente>" & vbNewLine
        ' The transmitter's country comes from VARCombobox1 and its code from TextBox3. Neither is
        ' checked, so an empty value produces an empty element.
        VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<IdPaese>" & VARCombobox1 & "</IdPaese>" & vbNewLine
        VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<IdCodice>" & TextBox3.Text & "</IdCodice>" & vbNewLine
        VARText = VARText & VARTab & VARTab & VARTab & "</IdTrasmittente>" & vbNewLine
        ' Replace removes every occurrence of the mask text NNNN-AAAA. A field left at its mask
        ' therefore gives an empty ProgressivoInvio, and "7NNNN-AAAA" would become "7".
        VARText = VARText & VARTab & VARTab & VARTab & "<ProgressivoInvio>" & TextBox4.Text.Replace("NNNN-AAAA", "") & "</ProgressivoInvio>" & vbNewLine
        VARText = VARText & VARTab & VARTab & VARTab & "<FormatoTrasmissione>" & TextBox5.Text & "</FormatoTrasmissione>" & vbNewLine
        VARText = VARText & VARTab & VARTab & VARTab & "<CodiceDestinatario>" & TextBox6.Text & "</CodiceDestinatario>" & vbNewLine
        ' ContattiTrasmittente is written only when the phone (TextBox7) or the email (TextBox8)
        ' is filled, so the container is never empty. Each child is then tested on its own.
        If TextBox7.Text <> "" Or TextBox8.Text <> "" Then
            VARText = VARText & VARTab & VARTab & VARTab & "<ContattiTrasmittente>" & vbNewLine
            If TextBox7.Text <> "" Then
                VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<Telefono>" & TextBox7.Text & "</Telefono>" & vbNewLine
            End If
            If TextBox8.Text <> "" Then
                VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<Email>" & TextBox8.Text & "</Email>" & vbNewLine
            End If
            VARText = VARText & VARTab & VARTab & VARTab & "</ContattiTrasmittente>" & vbNewLine
        End If
        ' PECDestinatario sits directly under DatiTrasmissione, after the contacts block, and
        ' appears only when TextBox209 has text.
        If TextBox209.Text <> "" Then
            VARText = VARText & VARTab & VARTab & "<PECDestinatario>" & TextBox209.Text & "</PECDestinatario>" & vbNewLine
        End If
        VARText = VARText & VARTab & VARTab & "</DatiTrasmissione>" & vbNewLine

        ' In the seller block the VAT id (country and code) is always written, while CodiceFiscale
        ' and the professional register fields appear only when filled.
        VARText = VARText & VARTab & VARTab & "<CedentePrestatore>" & vbNewLine
        VARText = VARText & VARTab & VARTab & VARTab & "<DatiAnagrafici>" & vbNewLine
        VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<IdFiscaleIVA>" & vbNewLine
        ' The seller's country comes from VARCombobox2, which is separate from the country of the
        ' seller's Sede (VARCombobox3), so the two can differ.
        VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<IdPaese>" & VARCombobox2 & "</IdPaese>" & vbNewLine
        VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<IdCodice>" & TextBox11.Text & "</IdCodice>" & vbNewLine
        VARText = VARText & VARTab & VARTab & VARTab & VARTab & "</IdFiscaleIVA>" & vbNewLine
        If TextBox12.Text <> "" Then
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<CodiceFiscale>" & TextBox12.Text & "</CodiceFiscale>" & vbNewLine
        End If
        VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<Anagrafica>" & vbNewLine
        ' RadioButton1 chooses between a single Denominazione and the Nome/Cognome pair. Only the
        ' chosen branch is read, so text left in the other boxes is ignored. Titolo and CodiceEORI
        ' belong only to the person branch.
        If RadioButton1.Checked = True Then
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<Denominazione>" & TextBox13.Text & "</Denominazione>" & vbNewLine
        Else
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<Nome>" & TextBox14.Text & "</Nome>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<Cognome>" & TextBox15.Text & "</Cognome>" & vbNewLine
            If TextBox16.Text <> "" Then
                VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<Titolo>" & TextBox16.Text & "</Titolo>" & vbNewLine
            End If
            If TextBox17.Text <> "" Then
                VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<CodiceEORI>" & TextBox17.Text & "</CodiceEORI>" & vbNewLine
            End If
        End If

        VARText = VARText & VARTab & VARTab & VARTab & VARTab & "</Anagrafica>" & vbNewLine
        If TextBox18.Text <> "" Then
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<AlboProfessionale>" & TextBox18.Text & "</AlboProfessionale>" & vbNewLine
        End If
        If TextBox19.Text <> "" Then
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<ProvinciaAlbo>" & TextBox19.Text & "</ProvinciaAlbo>" & vbNewLine
        End If
        If TextBox20.Text <> "" Then
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<NumeroIscrizioneAlbo>" & TextBox20.Text & "</NumeroIscrizioneAlbo>" & vbNewLine
        End If
        ' An empty box and the untouched mask AAAA-MM-GG both count as no date. VB's And evaluates
        ' both comparisons, which does no harm here.
        If TextBox21.Text <> "" And TextBox21.Text <> "AAAA-MM-GG" Then
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<DataIscrizionealbo>" & TextBox21.Text & "</DataIscrizionealbo>" & vbNewLine
        End If

        ' RegimeFiscale is written even when empty, and the check comes after it. The message box
        ' only warns: building continues and the empty element stays in the text.
        VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<RegimeFiscale>" & TextBox22.Text & "</RegimeFiscale>" & vbNewLine
        If TextBox22.Text = "" Then
            MsgBox("Attenzione! Regime Fiscale non indicato!", MsgBoxStyle.Critical)
        End If
        VARText = VARText & VARTab & VARTab & VARTab & "</DatiAnagrafici>" & vbNewLine

        VARText = VARText & VARTab & VARTab & VARTab & "<Sede>" & vbNewLine
        ' Indirizzo, CAP and Comune of the seller's Sede are always written. NumeroCivico is
        ' optional.
        VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<Indirizzo>" & TextBox23.Text & "</Indirizzo>" & vbNewLine
        If TextBox24.Text <> "" Then
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<NumeroCivico>" & TextBox24.Text & "</NumeroCivico>" & vbNewLine
        End If
        VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<CAP>" & TextBox25.Text & "</CAP>" & vbNewLine
        VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<Comune>" & TextBox26.Text & "</Comune>" & vbNewLine
        ' Provincia is written only when the country in VARCombobox3 is IT, and round brackets are
        ' stripped, so "(AB)" becomes "AB". Nazione follows in every case.
        If VARCombobox3 = "IT" Then
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<Provincia>" & TextBox27.Text.Replace("(", "").Replace(")", "") & "</Provincia>" & vbNewLine
        End If
        VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<Nazione>" & VARCombobox3 & "</Nazione>" & vbNewLine
        VARText = VARText & VARTab & VARTab & VARTab & "</Sede>" & vbNewLine

        ' The permanent establishment block is controlled by CheckBox4. Unlike Sede, its Provincia
        ' is written for any country, and Nazione comes from TextBox33 instead of a VARCombobox
        ' field.
        If CheckBox4.Checked = True Then   'StabileOrganizzazione
            VARText = VARText & VARTab & VARTab & VARTab & "<StabileOrganizzazione>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<Indirizzo>" & TextBox28.Text & "</Indirizzo>" & vbNewLine
            If TextBox29.Text <> "" Then
                VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<NumeroCivico>" & TextBox29.Text & "</NumeroCivico>" & vbNewLine
            End If
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<CAP>" & TextBox30.Text & "</CAP>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<Comune>" & TextBox31.Text & "</Comune>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<Provincia>" & TextBox32.Text.Replace("(", "").Replace(")", "") & "</Provincia>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<Nazione>" & TextBox33.Text & "</Nazione>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & "</StabileOrganizzazione>" & vbNewLine
        End If

        ' The REA registration is controlled by CheckBox5. CapitaleSociale appears when any of
        ' CheckBox6, CheckBox7 or CheckBox8 is ticked, and SocioUnico only with CheckBox8.
        ' StatoLiquidazione is always written inside the block.
        If CheckBox5.Checked = True Then    'IscrizioneREA
            VARText = VARText & VARTab & VARTab & VARTab & "<IscrizioneREA>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<Ufficio>" & TextBox34.Text & "</Ufficio>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<NumeroREA>" & TextBox35.Text & "</NumeroREA>" & vbNewLine
            If CheckBox6.Checked = True Or CheckBox7.Checked = True Or CheckBox8.Checked = True Then
                VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<CapitaleSociale>" & TextBox36.Text & "</CapitaleSociale>" & vbNewLine
            End If
            If CheckBox8.Checked = True Then
                VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<SocioUnico>" & VARCombobox4 & "</SocioUnico>" & vbNewLine
            End If
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<StatoLiquidazione>" & VARCombobox5 & "</StatoLiquidazione>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & "</IscrizioneREA>" & vbNewLine
        End If

        ' Contatti opens only if the phone, fax or email is filled, in the same way as the
        ' transmitter contacts. Each child is then written only when its own box has text.
        If TextBox37.Text <> "" Or TextBox38.Text <> "" Or TextBox39.Text <> "" Then   ' Contatti
            VARText = VARText & VARTab & VARTab & VARTab & "<Contatti>" & vbNewLine
            If TextBox37.Text <> "" Then    'Telefono
                VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<Telefono>" & TextBox37.Text & "</Telefono>" & vbNewLine
            End If
            If TextBox38.Text <> "" Then    'Fax
                VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<Fax>" & TextBox38.Text & "</Fax>" & vbNewLine
            End If
            If TextBox39.Text <> "" Then    'Email
                VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<Email>" & TextBox39.Text & "</Email>" & vbNewLine
            End If
            VARText = VARText & VARTab & VARTab & VARTab & "</Contatti>" & vbNewLine
        End If

        ' RiferimentoAmministrazione is the last child of CedentePrestatore and is written only
        ' when TextBox40 is filled.
        If TextBox40.Text <> "" Then    'RiferimentoAmministrazione     
            VARText = VARText & VARTab & VARTab & VARTab & "<RiferimentoAmministrazione>" & TextBox40.Text & "</RiferimentoAmministrazione>" & vbNewLine
        End If
        VARText = VARText & VARTab & VARTab & "</CedentePrestatore>" & vbNewLine

        ' The seller's fiscal representative (CheckBox1) is a sibling of CedentePrestatore, so it
        ' is written after that block closes. RadioButton3 chooses company or person, as it does
        ' for the seller.
        If CheckBox1.Checked = True Then    'RappresentanteFiscale
            VARText = VARText & VARTab & VARTab & "<RappresentanteFiscale>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & "<DatiAnagrafici>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<IdFiscaleIVA>" & vbNewLine
            ' The representative has its own country field, VARCombobox6, separate from the
            ' seller's country.
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<IdPaese>" & VARCombobox6 & "</IdPaese>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<IdCodice>" & TextBox43.Text & "</IdCodice>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "</IdFiscaleIVA>" & vbNewLine
            If TextBox44.Text <> "" Then
                VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<CodiceFiscale>" & TextBox44.Text & "</CodiceFiscale>" & vbNewLine
            End If
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<Anagrafica>" & vbNewLine
            If RadioButton3.Checked = True Then
                VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<Denominazione>" & TextBox45.Text & "</Denominazione>" & vbNewLine
            Else
                VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<Nome>" & TextBox46.Text & "</Nome>" & vbNewLine
                VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<Cognome>" & TextBox47.Text & "</Cognome>" & vbNewLine
                If TextBox48.Text <> "" Then
                    VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<Titolo>" & TextBox48.Text & "</Titolo>" & vbNewLine
                End If
                If TextBox49.Text <> "" Then
                    VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<CodiceEORI>" & TextBox49.Text & "</CodiceEORI>" & vbNewLine
                End If
            End If
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "</Anagrafica>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & "</DatiAnagrafici>" & vbNewLine
            VARText = VARText & VARTab & VARTab & "</RappresentanteFiscale>" & vbNewLine
        End If

        ' For the buyer's identity, a non-empty TextBox55 replaces the VAT id with CodiceFiscale,
        ' so the two never appear together. When TextBox55 is empty, IdFiscaleIVA is written from
        ' VARCombobox7 and TextBox56 even if those are blank.
        VARText = VARText & VARTab & VARTab & "<CessionarioCommittente>" & vbNewLine
        VARText = VARText & VARTab & VARTab & VARTab & "<DatiAnagrafici>" & vbNewLine
        If TextBox55.Text = "" Then
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<IdFiscaleIVA>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<IdPaese>" & VARCombobox7 & "</IdPaese>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<IdCodice>" & TextBox56.Text & "</IdCodice>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "</IdFiscaleIVA>" & vbNewLine

        Else
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<CodiceFiscale>" & TextBox55.Text & "</CodiceFiscale>" & vbNewLine
        End If

        VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<Anagrafica>" & vbNewLine
        ' RadioButton5 chooses a company name or first and last name for the buyer. Titolo and
        ' CodiceEORI again belong only to the person branch.
        If RadioButton5.Checked = True Then
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<Denominazione>" & TextBox54.Text & "</Denominazione>" & vbNewLine
        Else
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<Nome>" & TextBox53.Text & "</Nome>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<Cognome>" & TextBox52.Text & "</Cognome>" & vbNewLine
            If TextBox51.Text <> "" Then
                VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<Titolo>" & TextBox51.Text & "</Titolo>" & vbNewLine
            End If
            If TextBox50.Text <> "" Then
                VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<CodiceEORI>" & TextBox50.Text & "</CodiceEORI>" & vbNewLine
            End If
        End If
        VARText = VARText & VARTab & VARTab & VARTab & VARTab & "</Anagrafica>" & vbNewLine
        VARText = VARText & VARTab & VARTab & VARTab & "</DatiAnagrafici>" & vbNewLine
        ' The buyer's Sede mirrors the seller's: address, CAP and Comune are always written, and
        ' NumeroCivico only when present.
        VARText = VARText & VARTab & VARTab & VARTab & "<Sede>" & vbNewLine
        VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<Indirizzo>" & TextBox63.Text & "</Indirizzo>" & vbNewLine
        If TextBox62.Text <> "" Then
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<NumeroCivico>" & TextBox62.Text & "</NumeroCivico>" & vbNewLine
        End If
        VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<CAP>" & TextBox61.Text & "</CAP>" & vbNewLine
        VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<Comune>" & TextBox60.Text & "</Comune>" & vbNewLine
        ' This follows the seller's rule: Provincia only for the country IT in VARCombobox8, with
        ' the brackets removed.
        If VARCombobox8 = "IT" Then
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<Provincia>" & TextBox59.Text.Replace("(", "").Replace(")", "") & "</Provincia>" & vbNewLine
        End If
        VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<Nazione>" & VARCombobox8 & "</Nazione>" & vbNewLine

        VARText = VARText & VARTab & VARTab & VARTab & "</Sede>" & vbNewLine
        ' The buyer's permanent establishment is controlled by CheckBox29. Every field is written,
        ' NumeroCivico included, even when empty.
        If CheckBox29.Checked = True Then    'StabileOrganizzazione Cessionario
            VARText = VARText & VARTab & VARTab & VARTab & "<StabileOrganizzazione>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<Indirizzo>" & TextBox215.Text & "</Indirizzo>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<NumeroCivico>" & TextBox214.Text & "</NumeroCivico>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<CAP>" & TextBox213.Text & "</CAP>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<Comune>" & TextBox212.Text & "</Comune>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<Provincia>" & TextBox211.Text.Replace("(", "").Replace(")", "") & "</Provincia>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<Nazione>" & TextBox210.Text & "</Nazione>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & "</StabileOrganizzazione>" & vbNewLine
        End If

        ' The buyer's fiscal representative is written inside CessionarioCommittente, before its
        ' closing tag. It carries only the VAT id and the name, with RadioButton13 choosing
        ' company or person, and has no CodiceFiscale, Titolo or CodiceEORI.
        If CheckBox30.Checked = True Then    'RappresentanteFiscale Cessionario
            VARText = VARText & VARTab & VARTab & "<RappresentanteFiscale>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & "<DatiAnagrafici>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<IdFiscaleIVA>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<IdPaese>" & VARCombobox34 & "</IdPaese>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<IdCodice>" & TextBox222.Text & "</IdCodice>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "</IdFiscaleIVA>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<Anagrafica>" & vbNewLine
            If RadioButton13.Checked = True Then
                VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<Denominazione>" & TextBox220.Text & "</Denominazione>" & vbNewLine
            Else
                VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<Nome>" & TextBox219.Text & "</Nome>" & vbNewLine
                VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<Cognome>" & TextBox218.Text & "</Cognome>" & vbNewLine
            End If
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "</Anagrafica>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & "</DatiAnagrafici>" & vbNewLine
            VARText = VARText & VARTab & VARTab & "</RappresentanteFiscale>" & vbNewLine
        End If
        VARText = VARText & VARTab & VARTab & "</CessionarioCommittente>" & vbNewLine

        ' The third party or issuing subject is controlled by CheckBox3. It ends with
        ' SoggettoEmittente from VARCombobox10, written after its DatiAnagrafici.
        If CheckBox3.Checked = True Then      'TerzoIntermediarioOSoggettoEmittente
            VARText = VARText & VARTab & VARTab & "<TerzoIntermediarioOSoggettoEmittente>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & "<DatiAnagrafici>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<IdFiscaleIVA>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<IdPaese>" & VARCombobox9 & "</IdPaese>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<IdCodice>" & TextBox70.Text & "</IdCodice>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "</IdFiscaleIVA>" & vbNewLine
            If TextBox69.Text <> "" Then
                VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<CodiceFiscale>" & TextBox69.Text & "</CodiceFiscale>" & vbNewLine
            End If
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "<Anagrafica>" & vbNewLine
            If RadioButton7.Checked = True Then
                VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<Denominazione>" & TextBox68.Text & "</Denominazione>" & vbNewLine
            Else
                VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<Nome>" & TextBox67.Text & "</Nome>" & vbNewLine
                VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<Cognome>" & TextBox66.Text & "</Cognome>" & vbNewLine
                If TextBox65.Text <> "" Then
                    VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<Titolo>" & TextBox65.Text & "</Titolo>" & vbNewLine
                End If
                If TextBox64.Text <> "" Then
                    VARText = VARText & VARTab & VARTab & VARTab & VARTab & VARTab & "<CodiceEORI>" & TextBox64.Text & "</CodiceEORI>" & vbNewLine
                End If
            End If
            VARText = VARText & VARTab & VARTab & VARTab & VARTab & "</Anagrafica>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & "</DatiAnagrafici>" & vbNewLine
            VARText = VARText & VARTab & VARTab & VARTab & "<SoggettoEmittente>" & VARCombobox10 & "</SoggettoEmittente>" & vbNewLine
            VARText = VARText & VARTab & VARTab & "</TerzoIntermediarioOSoggettoEmittente>" & vbNewLine
        End If
        ' The header ends here. Everything after this is repeated for each row of DataGridView1.
        VARText = VARText & VARTab & "</FatturaElettronicaHeader>" & vbNewLine

        VARConta2 = 0
        ' Each row of DataGridView1 gives one FatturaElettronicaBody, and all of them share the
        ' single header above. With zero rows the loop does not run, and the root closes with only
        ' the header.
        For ArticoliFattura = 0 To DataGridView1.RowCount - 1
            VARConta2 = 0

            ' Column 1 of the invoice row is the key every child grid is filtered on, matched
            ' against column 1 of DataGridView2 through DataGridView22. The cell is converted to
            ' Integer on assignment, so a non-numeric value raises an error. For example, if
            ' column 1 is 3, only lines, payments and attachments whose column 1 is 3 are written.
            VARConta2 = DataGridView1.Item(1, ArticoliFattura).Value


            Dim Cont, VarStr As Integer

            ' VarStr is the current row index, used to read the invoice's own cells.
            VarStr = ArticoliFattura
            VARText = VARText & vbTab & "<FatturaElettronicaBody>" & vbNewLine

            VARText = VARText & vbTab & vbTab & "<DatiGenerali>" & vbNewLine
            VARText = VARText & vbTab & vbTab & vbTab & "<DatiGeneraliDocumento>" & vbNewLine
            VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<TipoDocumento>" & DataGridView1.Item(2, VarStr).Value & "</TipoDocumento>" & vbNewLine
            VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<Divisa>" & DataGridView1.Item(3, VarStr).Value & "</Divisa>" & vbNewLine
            ' The mask text is removed from the date, so an untouched date gives an empty Data
            ' element.
            VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<Data>" & DataGridView1.Item(4, VarStr).Value.ToString.Replace("AAAA-MM-GG", "") & "</Data>" & vbNewLine
            ' Numero is built as column 5, a slash, the first four characters of the date in
            ' column 4, then a slash and column 6 when that suffix is neither empty nor a single
            ' space. For example, number 12 with suffix A gives "12/" followed by those four
            ' characters and "/A". Column 4 must hold at least four characters or Substring raises
            ' an error.
            If DataGridView1.Item(6, VarStr).Value = "" Or DataGridView1.Item(6, VarStr).Value = " " Then
                VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<Numero>" & DataGridView1.Item(5, VarStr).Value & "/" & DataGridView1.Item(4, VarStr).Value.ToString.Substring(0, 4) & "</Numero>" & vbNewLine
            Else
                VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<Numero>" & DataGridView1.Item(5, VarStr).Value & "/" & DataGridView1.Item(4, VarStr).Value.ToString.Substring(0, 4) & "/" & DataGridView1.Item(6, VarStr).Value & "</Numero>" & vbNewLine
            End If
            ' The withholding block is written when column 7 holds a type. Columns 8 to 10 then
            ' follow without checks.
            If DataGridView1.Item(7, VarStr).Value <> "" Then  'RITENUTA
                VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<DatiRitenuta>" & vbNewLine
                VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<TipoRitenuta>" & DataGridView1.Item(7, VarStr).Value & "</TipoRitenuta>" & vbNewLine
                VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<ImportoRitenuta>" & DataGridView1.Item(8, VarStr).Value & "</ImportoRitenuta>" & vbNewLine
                VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<AliquotaRitenuta>" & DataGridView1.Item(9, VarStr).Value & "</AliquotaRitenuta>" & vbNewLine
                VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<CausalePagamento>" & DataGridView1.Item(10, VarStr).Value & "</CausalePagamento>" & vbNewLine
                VARText = VARText & vbTab & vbTab & vbTab & vbTab & "</DatiRitenuta>" & vbNewLine
            End If
            ' The stamp duty block appears only when column 11 has an amount.
            If DataGridView1.Item(11, VarStr).Value <> "" Then
                VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<Bollo>" & vbNewLine
                VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<ImportoBollo>" & DataGridView1.Item(11, VarStr).Value & "</ImportoBollo>" & vbNewLine
                VARText = VARText & vbTab & vbTab & vbTab & vbTab & "</Bollo>" & vbNewLine
            End If
            ' One DatiCassaPrevidenziale is written for each DataGridView5 row of this invoice.
            ' Zero cells are recognised only by the exact text "0.00", so "0" or "0,00" would
            ' still be written. Natura is added only when the fund's VAT rate reads "0.00", and
            ' Ritenuta is left out when it reads "NO" or is empty.
            For Cont = 0 To DataGridView5.RowCount - 1
                If DataGridView5.Item(1, Cont).Value = VARConta2 Then
                    VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<DatiCassaPrevidenziale>" & vbNewLine
                    VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<TipoCassa>" & DataGridView5.Item(2, Cont).Value & "</TipoCassa>" & vbNewLine
                    VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<AlCassa>" & DataGridView5.Item(4, Cont).Value & "</AlCassa>" & vbNewLine
                    VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<ImportoContributoCassa>" & DataGridView5.Item(3, Cont).Value & "</ImportoContributoCassa>" & vbNewLine
                    If DataGridView5.Item(5, Cont).Value <> "0.00" Then
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<ImponibileCassa>" & DataGridView5.Item(5, Cont).Value & "</ImponibileCassa>" & vbNewLine
                    End If
                    VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<AliquotaIVA>" & DataGridView5.Item(6, Cont).Value & "</AliquotaIVA>" & vbNewLine
                    If DataGridView5.Item(7, Cont).Value <> "NO" And DataGridView5.Item(7, Cont).Value <> "" Then
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<Ritenuta>" & DataGridView5.Item(7, Cont).Value & "</Ritenuta>" & vbNewLine
                    End If
                    If DataGridView5.Item(6, Cont).Value = "0.00" Then
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<Natura>" & DataGridView5.Item(8, Cont).Value & "</Natura>" & vbNewLine
                    End If
                    If DataGridView5.Item(9, Cont).Value <> "" Then
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<RiferimentoAmministrazione>" & DataGridView5.Item(9, Cont).Value & "</RiferimentoAmministrazione>" & vbNewLine
                    End If
                    VARText = VARText & vbTab & vbTab & vbTab & vbTab & "</DatiCassaPrevidenziale>" & vbNewLine
                End If
            Next
            ' Document-level discounts and surcharges come from DataGridView6. Percentuale and
            ' Importo are each left out when they read exactly "0.00", so a row can carry either
            ' one or both.
            For Cont = 0 To DataGridView6.RowCount - 1
                If DataGridView6.Item(1, Cont).Value = VARConta2 Then
                    VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<ScontoMaggiorazione>" & vbNewLine
                    VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<Tipo>" & DataGridView6.Item(2, Cont).Value & "</Tipo>" & vbNewLine
                    If DataGridView6.Item(3, Cont).Value <> "0.00" Then
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<Percentuale>" & DataGridView6.Item(3, Cont).Value & "</Percentuale>" & vbNewLine
                    End If
                    If DataGridView6.Item(4, Cont).Value <> "0.00" Then
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<Importo>" & DataGridView6.Item(4, Cont).Value & "</Importo>" & vbNewLine
                    End If
                    VARText = VARText & vbTab & vbTab & vbTab & vbTab & "</ScontoMaggiorazione>" & vbNewLine
                End If
            Next
            ' The total and the rounding are written only when they differ from the text "0.00".
            ' Causale and Art73 are written only when non-empty.
            If DataGridView1.Item(12, VarStr).Value <> "0.00" Then   'IMPORTOTOTALEDOCUMENTO
                VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<ImportoTotaleDocumento>" & DataGridView1.Item(12, VarStr).Value & "</ImportoTotaleDocumento>" & vbNewLine
            End If
            If DataGridView1.Item(13, VarStr).Value <> "0.00" Then   'ARROTONDAMENTO
                VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<Arrotondamento>" & DataGridView1.Item(13, VarStr).Value & "</Arrotondamento>" & vbNewLine
            End If
            If DataGridView1.Item(14, VarStr).Value <> "" Then   'CAUSALI
                VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<Causale>" & DataGridView1.Item(14, VarStr).Value & "</Causale>" & vbNewLine
            End If
            If DataGridView1.Item(15, VarStr).Value <> "" Then   'ART.73
                VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<Art73>" & DataGridView1.Item(15, VarStr).Value & "</Art73>" & vbNewLine
            End If
            VARText = VARText & vbTab & vbTab & vbTab & "</DatiGeneraliDocumento>" & vbNewLine

            If DataGridView7.RowCount > 0 Then
                Dim VARData, VARID, VARIdNumeroLinee, Cig, Cup As String
                VARData = "" : VARID = "" : Cup = "" : Cig = "" : VARIdNumeroLinee = ""
                ' One DatiOrdineAcquisto per row of this document. The RiferimentoNumeroLinea
                ' values come from every row of this document whose column 3 equals this
                ' IdDocumento. Two rows with the same id therefore each
                ' produce a block that lists both line numbers. NumItem, CodiceCup and CodiceCIG
                ' are written only when non-empty.
                For VARIndexID = 0 To DataGridView7.RowCount - 1
                    If DataGridView7.Item(1, VARIndexID).Value = VARConta2 Then
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<DatiOrdineAcquisto>" & vbNewLine

                        ' The five values are copied out of the row before the inner loop scans
                        ' the same grid again with a different index.
                        VARID = Me.DataGridView7.Item(3, VARIndexID).Value
                        VARData = Me.DataGridView7.Item(4, VARIndexID).Value
                        VARIdNumeroLinee = Me.DataGridView7.Item(5, VARIndexID).Value
                        Cup = Me.DataGridView7.Item(6, VARIndexID).Value
                        Cig = Me.DataGridView7.Item(7, VARIndexID).Value


                        For VARIndexRigheLinee = 0 To DataGridView7.RowCount - 1
                            If DataGridView7.Item(1, VARIndexRigheLinee).Value = VARConta2 And DataGridView7.Item(3, VARIndexRigheLinee).Value = VARID Then
                                VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<RiferimentoNumeroLinea>" & DataGridView7.Item(2, VARIndexRigheLinee).Value & "</RiferimentoNumeroLinea>" & vbNewLine
                            End If
                        Next

                        ' IdDocumento and Data are written after the line references and are
                        ' always present. The three optional codes follow.
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<IdDocumento>" & VARID & "</IdDocumento>" & vbNewLine
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<Data>" & VARData & "</Data>" & vbNewLine
                        If VARIdNumeroLinee <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<NumItem>" & VARIdNumeroLinee & "</NumItem>" & vbNewLine
                        End If
                        If Cup <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<CodiceCup>" & Cup & "</CodiceCup>" & vbNewLine
                        End If
                        If Cig <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<CodiceCIG>" & Cig & "</CodiceCIG>" & vbNewLine
                        End If
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & "</DatiOrdineAcquisto>" & vbNewLine
                    End If
                Next

            End If
            ' DatiContratto uses the same layout and the same columns 3 to 7 as the order block,
            ' read from DataGridView8.
            If DataGridView8.RowCount > 0 Then
                Dim VARData, VARID, VARIdNumeroLinee, Cig, Cup As String
                VARData = "" : VARID = "" : Cup = "" : Cig = "" : VARIdNumeroLinee = ""
                For VARIndexID = 0 To DataGridView8.RowCount - 1
                    If DataGridView8.Item(1, VARIndexID).Value = VARConta2 Then
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<DatiContratto>" & vbNewLine

                        VARID = Me.DataGridView8.Item(3, VARIndexID).Value
                        VARData = Me.DataGridView8.Item(4, VARIndexID).Value
                        VARIdNumeroLinee = Me.DataGridView8.Item(5, VARIndexID).Value
                        Cup = Me.DataGridView8.Item(6, VARIndexID).Value
                        Cig = Me.DataGridView8.Item(7, VARIndexID).Value


                        ' Here the line-number scan compares column 3 only. Any DataGridView8 row
                        ' with the same IdDocumento adds its column 2 line number, whatever
                        ' invoice its column 1 names.
                        For VARIndexRigheLinee = 0 To DataGridView8.RowCount - 1
                            If DataGridView8.Item(3, VARIndexRigheLinee).Value = VARID Then
                                VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<RiferimentoNumeroLinea>" & DataGridView8.Item(2, VARIndexRigheLinee).Value & "</RiferimentoNumeroLinea>" & vbNewLine
                            End If
                        Next

                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<IdDocumento>" & VARID & "</IdDocumento>" & vbNewLine
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<Data>" & VARData & "</Data>" & vbNewLine
                        If VARIdNumeroLinee <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<NumItem>" & VARIdNumeroLinee & "</NumItem>" & vbNewLine
                        End If
                        If Cup <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<CodiceCup>" & Cup & "</CodiceCup>" & vbNewLine
                        End If
                        If Cig <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<CodiceCIG>" & Cig & "</CodiceCIG>" & vbNewLine
                        End If
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & "</DatiContratto>" & vbNewLine
                    End If
                Next

            End If
            ' DatiConvenzione uses the same layout as DatiContratto, read from DataGridView9.
            If DataGridView9.RowCount > 0 Then
                Dim VARData, VARID, VARIdNumeroLinee, Cig, Cup As String
                VARData = "" : VARID = "" : Cup = "" : Cig = "" : VARIdNumeroLinee = ""
                For VARIndexID = 0 To DataGridView9.RowCount - 1
                    If DataGridView9.Item(1, VARIndexID).Value = VARConta2 Then
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<DatiConvenzione>" & vbNewLine

                        VARID = Me.DataGridView9.Item(3, VARIndexID).Value
                        VARData = Me.DataGridView9.Item(4, VARIndexID).Value
                        VARIdNumeroLinee = Me.DataGridView9.Item(5, VARIndexID).Value
                        Cup = Me.DataGridView9.Item(6, VARIndexID).Value
                        Cig = Me.DataGridView9.Item(7, VARIndexID).Value


                        ' As with DatiContratto, rows are matched on column 3 alone.
                        For VARIndexRigheLinee = 0 To DataGridView9.RowCount - 1
                            If DataGridView9.Item(3, VARIndexRigheLinee).Value = VARID Then
                                VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<RiferimentoNumeroLinea>" & DataGridView9.Item(2, VARIndexRigheLinee).Value & "</RiferimentoNumeroLinea>" & vbNewLine
                            End If
                        Next

                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<IdDocumento>" & VARID & "</IdDocumento>" & vbNewLine
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<Data>" & VARData & "</Data>" & vbNewLine
                        If VARIdNumeroLinee <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<NumItem>" & VARIdNumeroLinee & "</NumItem>" & vbNewLine
                        End If
                        If Cup <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<CodiceCup>" & Cup & "</CodiceCup>" & vbNewLine
                        End If
                        If Cig <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<CodiceCIG>" & Cig & "</CodiceCIG>" & vbNewLine
                        End If
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & "</DatiConvenzione>" & vbNewLine
                    End If
                Next

            End If
            ' DatiRicezione uses the same layout, read from DataGridView10.
            If DataGridView10.RowCount > 0 Then
                Dim VARData, VARID, VARIdNumeroLinee, Cig, Cup As String
                VARData = "" : VARID = "" : Cup = "" : Cig = "" : VARIdNumeroLinee = ""
                For VARIndexID = 0 To DataGridView10.RowCount - 1
                    If DataGridView10.Item(1, VARIndexID).Value = VARConta2 Then
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<DatiRicezione>" & vbNewLine

                        VARID = Me.DataGridView10.Item(3, VARIndexID).Value
                        VARData = Me.DataGridView10.Item(4, VARIndexID).Value
                        VARIdNumeroLinee = Me.DataGridView10.Item(5, VARIndexID).Value
                        Cup = Me.DataGridView10.Item(6, VARIndexID).Value
                        Cig = Me.DataGridView10.Item(7, VARIndexID).Value


                        ' Rows are matched on column 3 alone, as for DatiContratto.
                        For VARIndexRigheLinee = 0 To DataGridView10.RowCount - 1
                            If DataGridView10.Item(3, VARIndexRigheLinee).Value = VARID Then
                                VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<RiferimentoNumeroLinea>" & DataGridView10.Item(2, VARIndexRigheLinee).Value & "</RiferimentoNumeroLinea>" & vbNewLine
                            End If
                        Next

                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<IdDocumento>" & VARID & "</IdDocumento>" & vbNewLine
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<Data>" & VARData & "</Data>" & vbNewLine
                        If VARIdNumeroLinee <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<NumItem>" & VARIdNumeroLinee & "</NumItem>" & vbNewLine
                        End If
                        If Cup <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<CodiceCup>" & Cup & "</CodiceCup>" & vbNewLine
                        End If
                        If Cig <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<CodiceCIG>" & Cig & "</CodiceCIG>" & vbNewLine
                        End If
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & "</DatiRicezione>" & vbNewLine
                    End If
                Next

            End If
            ' DatiFattureCollegate uses the same layout, read from DataGridView11.
            If DataGridView11.RowCount > 0 Then
                Dim VARData, VARID, VARIdNumeroLinee, Cig, Cup As String
                VARData = "" : VARID = "" : Cup = "" : Cig = "" : VARIdNumeroLinee = ""
                For VARIndexID = 0 To DataGridView11.RowCount - 1
                    If DataGridView11.Item(1, VARIndexID).Value = VARConta2 Then
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<DatiFattureCollegate>" & vbNewLine

                        VARID = Me.DataGridView11.Item(3, VARIndexID).Value
                        VARData = Me.DataGridView11.Item(4, VARIndexID).Value
                        VARIdNumeroLinee = Me.DataGridView11.Item(5, VARIndexID).Value
                        Cup = Me.DataGridView11.Item(6, VARIndexID).Value
                        Cig = Me.DataGridView11.Item(7, VARIndexID).Value


                        ' Rows are matched on column 3 alone, as for DatiContratto.
                        For VARIndexRigheLinee = 0 To DataGridView11.RowCount - 1
                            If DataGridView11.Item(3, VARIndexRigheLinee).Value = VARID Then
                                VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<RiferimentoNumeroLinea>" & DataGridView11.Item(2, VARIndexRigheLinee).Value & "</RiferimentoNumeroLinea>" & vbNewLine
                            End If
                        Next

                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<IdDocumento>" & VARID & "</IdDocumento>" & vbNewLine
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<Data>" & VARData & "</Data>" & vbNewLine
                        If VARIdNumeroLinee <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<NumItem>" & VARIdNumeroLinee & "</NumItem>" & vbNewLine
                        End If
                        If Cup <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<CodiceCup>" & Cup & "</CodiceCup>" & vbNewLine
                        End If
                        If Cig <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<CodiceCIG>" & Cig & "</CodiceCIG>" & vbNewLine
                        End If
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & "</DatiFattureCollegate>" & vbNewLine
                    End If
                Next

            End If
            If DataGridView12.RowCount > 0 Then
                For VARIndexID = 0 To DataGridView12.RowCount - 1
                    ' Each DataGridView12 row of this invoice gives its own DatiSAL with one
                    ' RiferimentoFase from column 2.
                    If DataGridView12.Item(1, VARIndexID).Value = VARConta2 Then
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<DatiSAL>" & vbNewLine
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<RiferimentoFase>" & DataGridView12.Item(2, VARIndexID).Value & "</RiferimentoFase>" & vbNewLine
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & "</DatiSAL>" & vbNewLine
                    End If
                Next
            End If
            If DataGridView13.RowCount > 0 Then
                For VARIndexID = 0 To DataGridView13.RowCount - 1
                    ' Each row gives one DatiDDT with a single RiferimentoNumeroLinea from column
                    ' 5. A transport document that covers several lines therefore needs several
                    ' rows, each repeating NumeroDDT and DataDDT.
                    If DataGridView13.Item(1, VARIndexID).Value = VARConta2 Then
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<DatiDDT>" & vbNewLine
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<NumeroDDT>" & DataGridView13.Item(3, VARIndexID).Value & "</NumeroDDT>" & vbNewLine
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<DataDDT>" & DataGridView13.Item(4, VARIndexID).Value & "</DataDDT>" & vbNewLine
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<RiferimentoNumeroLinea>" & DataGridView13.Item(5, VARIndexID).Value & "</RiferimentoNumeroLinea>" & vbNewLine
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & "</DatiDDT>" & vbNewLine
                    End If
                Next
            End If

            If DataGridView14.RowCount > 0 Then
                For VARIndexID = 0 To DataGridView14.RowCount - 1
                    ' For transport data, the carrier's VAT id is always written and each optional
                    ' element is skipped when its cell is empty. A non-empty Denominazione in
                    ' column 6 takes priority over the name pair in columns 7 and 8.
                    If DataGridView14.Item(1, VARIndexID).Value = VARConta2 Then
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<DatiTrasporto>" & vbNewLine
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<DatiAnagraficiVettore>" & vbNewLine
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<IdFiscaleIVA>" & vbNewLine
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<IdPaese>" & DataGridView14.Item(3, VARIndexID).Value & "</IdPaese>" & vbNewLine
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<IdCodice>" & DataGridView14.Item(4, VARIndexID).Value & "</IdCodice>" & vbNewLine
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</IdFiscaleIVA>" & vbNewLine
                        If DataGridView14.Item(5, VARIndexID).Value <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<CodiceFiscale>" & DataGridView14.Item(5, VARIndexID).Value & "</CodiceFiscale>" & vbNewLine
                        End If
                        ' Titolo and CodEORI are checked whether or not a company name was used,
                        ' unlike the party blocks in the header.
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<Anagrafica>" & vbNewLine

                        If DataGridView14.Item(6, VARIndexID).Value <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<Denominazione>" & DataGridView14.Item(6, VARIndexID).Value & "</Denominazione>" & vbNewLine
                        Else
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<Nome>" & DataGridView14.Item(7, VARIndexID).Value & "</Nome>" & vbNewLine
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<Cognome>" & DataGridView14.Item(8, VARIndexID).Value & "</Cognome>" & vbNewLine
                        End If
                        If DataGridView14.Item(9, VARIndexID).Value <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<Titolo>" & DataGridView14.Item(9, VARIndexID).Value & "</Titolo>" & vbNewLine
                        End If
                        If DataGridView14.Item(10, VARIndexID).Value <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<CodEORI>" & DataGridView14.Item(10, VARIndexID).Value & "</CodEORI>" & vbNewLine
                        End If
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</Anagrafica>" & vbNewLine
                        ' NumeroLicenzaGuida is the last child of DatiAnagraficiVettore, before
                        ' that element closes.
                        If DataGridView14.Item(11, VARIndexID).Value <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<NumeroLicenzaGuida>" & DataGridView14.Item(11, VARIndexID).Value & "</NumeroLicenzaGuida>" & vbNewLine
                        End If

                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "</DatiAnagraficiVettore>" & vbNewLine

                        ' The remaining transport fields come from columns 12 to 20 and 28, and
                        ' each is written only when its cell is non-empty.
                        If DataGridView14.Item(12, VARIndexID).Value <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<MezzoTrasporto>" & DataGridView14.Item(12, VARIndexID).Value & "</MezzoTrasporto>" & vbNewLine
                        End If
                        If DataGridView14.Item(13, VARIndexID).Value <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<CausaleTrasporto>" & DataGridView14.Item(13, VARIndexID).Value & "</CausaleTrasporto>" & vbNewLine
                        End If
                        If DataGridView14.Item(14, VARIndexID).Value <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<NumeroColli>" & DataGridView14.Item(14, VARIndexID).Value & "</NumeroColli>" & vbNewLine
                        End If
                        If DataGridView14.Item(15, VARIndexID).Value <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<Descrizione>" & DataGridView14.Item(15, VARIndexID).Value & "</Descrizione>" & vbNewLine
                        End If
                        If DataGridView14.Item(16, VARIndexID).Value <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<UnitaMisuraPeso>" & DataGridView14.Item(16, VARIndexID).Value & "</UnitaMisuraPeso>" & vbNewLine
                        End If
                        If DataGridView14.Item(17, VARIndexID).Value <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<PesoLordo>" & DataGridView14.Item(17, VARIndexID).Value & "</PesoLordo>" & vbNewLine
                        End If
                        If DataGridView14.Item(18, VARIndexID).Value <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<PesoNetto>" & DataGridView14.Item(18, VARIndexID).Value & "</PesoNetto>" & vbNewLine
                        End If
                        If DataGridView14.Item(19, VARIndexID).Value <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<DataOraRitiro>" & DataGridView14.Item(19, VARIndexID).Value & "</DataOraRitiro>" & vbNewLine
                        End If
                        If DataGridView14.Item(20, VARIndexID).Value <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<DataInizioTrasporto>" & DataGridView14.Item(20, VARIndexID).Value & "</DataInizioTrasporto>" & vbNewLine
                        End If
                        'TCTipoResa 
                        If DataGridView14.Item(21, VARIndexID).Value <> "" Then
                            ' A delivery term in column 21 also brings in the full delivery
                            ' address from columns 22 to 27. Only NumeroCivico is optional there.
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<TipoResa>" & DataGridView14.Item(21, VARIndexID).Value & "</TipoResa>" & vbNewLine
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<IndirizzoResa>"
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<Indirizzo>" & DataGridView14.Item(22, VARIndexID).Value & "</Indirizzo>" & vbNewLine
                            If DataGridView14.Item(23, VARIndexID).Value <> "" Then
                                VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<NumeroCivico>" & DataGridView14.Item(23, VARIndexID).Value & "</NumeroCivico>" & vbNewLine
                            End If
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<CAP>" & DataGridView14.Item(24, VARIndexID).Value & "</CAP>" & vbNewLine
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<Comune>" & DataGridView14.Item(25, VARIndexID).Value & "</Comune>" & vbNewLine
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<Provincia>" & DataGridView14.Item(26, VARIndexID).Value & "</Provincia>" & vbNewLine
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<Nazione>" & DataGridView14.Item(27, VARIndexID).Value & "</Nazione>" & vbNewLine
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "</IndirizzoResa>"
                        End If
                        If DataGridView14.Item(28, VARIndexID).Value <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<DataOraConsegna>" & DataGridView14.Item(28, VARIndexID).Value & "</DataOraConsegna>" & vbNewLine
                        End If
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & "</DatiTrasporto>" & vbNewLine
                    End If
                Next
            End If
            If DataGridView15.RowCount > 0 Then
                For VARIndexID = 0 To DataGridView15.RowCount - 1
                    ' Only the first DataGridView15 row for this invoice is used: Exit For stops
                    ' the scan after it is written.
                    If DataGridView15.Item(1, VARIndexID).Value = VARConta2 Then
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<FatturaPrincipale>" & vbNewLine
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<NumeroFatturaPrincipale>" & DataGridView15.Item(2, VARIndexID).Value & "</NumeroFatturaPrincipale>" & vbNewLine
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<DataFatturaPrincipale>" & DataGridView15.Item(3, VARIndexID).Value & "</DataFatturaPrincipale>" & vbNewLine
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & "</FatturaPrincipale>" & vbNewLine
                        Exit For
                    End If
                Next
            End If

            VARText = VARText & vbTab & vbTab & "</DatiGenerali>" & vbNewLine

            VARText = VARText & vbTab & vbTab & "<DatiBeniServizi>" & vbNewLine
            ' Each DataGridView2 row of this invoice gives one DettaglioLinee, in grid order.
            ' Column 3 is the line number that links article codes, discounts and other data to
            ' the line.
            For VARIndexID = 0 To DataGridView2.RowCount - 1
                If DataGridView2.Item(1, VARIndexID).Value = VARConta2 Then
                    VARText = VARText & vbTab & vbTab & vbTab & "<DettaglioLinee>" & vbNewLine
                    VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<NumeroLinea>" & DataGridView2.Item(3, VARIndexID).Value & "</NumeroLinea>" & vbNewLine
                    ' Only the description goes through SecurityElement.Escape, which turns &, <,
                    ' >, quotes and apostrophes into entities. Convert.ToString first turns a
                    ' Nothing cell into an empty string.
                    VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<Descrizione>" & System.Security.SecurityElement.Escape(Convert.ToString(DataGridView2.Item(5, VARIndexID).Value)) & "</Descrizione>" & vbNewLine
                    ' Article codes are the DataGridView3 rows that have this invoice id and, in
                    ' column 2, this line's number. Each one gives its own CodiceArticolo.
                    For VARIndexIDArticoli = 0 To DataGridView3.RowCount - 1
                        If DataGridView3.Item(1, VARIndexIDArticoli).Value = VARConta2 And DataGridView3.Item(2, VARIndexIDArticoli).Value = DataGridView2.Item(3, VARIndexID).Value Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<CodiceArticolo>" & vbNewLine
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<CodiceTipo>" & DataGridView3.Item(3, VARIndexIDArticoli).Value & "</CodiceTipo>" & vbNewLine
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<CodiceValore>" & DataGridView3.Item(4, VARIndexIDArticoli).Value & "</CodiceValore>" & vbNewLine
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & "</CodiceArticolo>" & vbNewLine
                        End If
                    Next

                    ' A quantity of "0.00" leaves out both Quantita and UnitaMisura, because the
                    ' unit is only tested inside this branch.
                    If DataGridView2.Item(6, VARIndexID).Value <> "0.00" Then
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<Quantita>" & DataGridView2.Item(6, VARIndexID).Value & "</Quantita>" & vbNewLine
                        If DataGridView2.Item(7, VARIndexID).Value <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<UnitaMisura>" & DataGridView2.Item(7, VARIndexID).Value & "</UnitaMisura>" & vbNewLine
                        End If
                    End If
                    ' Period dates are skipped only when they still show the mask AAAA-MM-GG. An
                    ' empty cell is written as an empty element.
                    If DataGridView2.Item(8, VARIndexID).Value <> "AAAA-MM-GG" Then
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<DataInizioPeriodo>" & DataGridView2.Item(8, VARIndexID).Value & "</DataInizioPeriodo>" & vbNewLine
                    End If
                    If DataGridView2.Item(9, VARIndexID).Value <> "AAAA-MM-GG" Then
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<DataFinePeriodo>" & DataGridView2.Item(9, VARIndexID).Value & "</DataFinePeriodo>" & vbNewLine
                    End If
                    ' PrezzoUnitario is copied from column 10 as it stands, with no formatting.
                    VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<PrezzoUnitario>" & DataGridView2.Item(10, VARIndexID).Value & "</PrezzoUnitario>" & vbNewLine

                    ' PrezzoTotale is calculated, not read. It starts from column 11, then for
                    ' each DataGridView16 row matching this invoice and line it subtracts the
                    ' column 5 amount when the type is SC and adds it otherwise. For example, 200
                    ' with an SC row of 20 and another row of 5 gives 185.
                    UNO = 0
                    ValoreTemp = CDbl(DataGridView2.Item(11, VARIndexID).Value.ToString.Replace(".", ","))
                    For VARIndexSconti = 0 To Me.DataGridView16.RowCount() - 1
                        If DataGridView16.Item(1, VARIndexSconti).Value = VARConta2 And DataGridView16.Item(2, VARIndexSconti).Value = DataGridView2.Item(3, VARIndexID).Value Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<ScontoMaggiorazione>" & vbNewLine
                            UNO = 1
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<Tipo>" & DataGridView16.Item(3, VARIndexSconti).Value & "</Tipo>" & vbNewLine
                            ' Percentuale and Importo are written as they stand, with no "0.00"
                            ' test, unlike the document-level discounts.
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<Percentuale>" & DataGridView16.Item(4, VARIndexSconti).Value & "</Percentuale>" & vbNewLine
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<Importo>" & DataGridView16.Item(5, VARIndexSconti).Value & "</Importo>" & vbNewLine
                            If DataGridView16.Item(3, VARIndexSconti).Value = "SC" Then
                                ' ValoreTemp goes through ToString and the same dot-to-comma swap
                                ' before each step, so the running total is parsed again the same
                                ' way as the grid amounts.
                                ValoreTemp = CDbl(ValoreTemp.ToString.Replace(".", ",")) - (CDbl(DataGridView16.Item(5, VARIndexSconti).Value.ToString.Replace(".", ",")) * 1)
                            Else
                                ValoreTemp = CDbl(ValoreTemp.ToString.Replace(".", ",")) + (CDbl(DataGridView16.Item(5, VARIndexSconti).Value.ToString.Replace(".", ",")) * 1)
                            End If
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & "</ScontoMaggiorazione>" & vbNewLine
                        End If
                    Next
                    UNO = 0
                    ValoreTemp = CDbl(ValoreTemp)
                    ' The adjusted price is formatted by NumeroConDecimali, and any comma is
                    ' turned back into a dot for the XML.
                    VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<PrezzoTotale>" & NumeroConDecimali(ValoreTemp.ToString).ToString.Replace(",", ".") & "</PrezzoTotale>" & vbNewLine

                    ' AliquotaIVA is copied from column 12. That same cell decides below whether
                    ' Natura is written.
                    VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<AliquotaIVA>" & DataGridView2.Item(12, VARIndexID).Value & "</AliquotaIVA>" & vbNewLine
                    If DataGridView2.Item(13, VARIndexID).Value <> "" Then
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<Ritenuta>" & DataGridView2.Item(13, VARIndexID).Value & "</Ritenuta>" & vbNewLine
                    End If
                    ' Natura appears only when the rate cell reads exactly "0.00". Ritenuta and
                    ' RiferimentoAmministrazione appear only when non-empty.
                    If DataGridView2.Item(12, VARIndexID).Value = "0.00" Then
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<Natura>" & DataGridView2.Item(14, VARIndexID).Value & "</Natura>" & vbNewLine
                    End If
                    If DataGridView2.Item(15, VARIndexID).Value <> "" Then
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<RiferimentoAmministrazione>" & DataGridView2.Item(15, VARIndexID).Value & "</RiferimentoAmministrazione>" & vbNewLine
                    End If


                    ' Other management data are the DataGridView18 rows that match the invoice and
                    ' the line. RiferimentoNumero is dropped at "0.00" and RiferimentoData at the
                    ' mask.
                    If DataGridView18.RowCount > 0 Then
                        For AltriDati = 0 To DataGridView18.RowCount - 1
                            If DataGridView18.Item(1, AltriDati).Value = VARConta2 And DataGridView18.Item(2, AltriDati).Value = DataGridView2.Item(3, VARIndexID).Value Then
                                VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<AltriDatiGestionali>" & vbNewLine
                                VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<TipoDato>" & DataGridView18.Item(3, AltriDati).Value & "</TipoDato>" & vbNewLine
                                If DataGridView18.Item(4, AltriDati).Value <> "" Then
                                    VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<RiferimentoTesto>" & DataGridView18.Item(4, AltriDati).Value & "</RiferimentoTesto>" & vbNewLine
                                End If
                                If DataGridView18.Item(5, AltriDati).Value <> "0.00" Then
                                    VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<RiferimentoNumero>" & DataGridView18.Item(5, AltriDati).Value & "</RiferimentoNumero>" & vbNewLine
                                End If
                                If DataGridView18.Item(6, AltriDati).Value <> "AAAA-MM-GG" Then
                                    VARText = VARText & vbTab & vbTab & vbTab & vbTab & vbTab & "<RiferimentoData>" & DataGridView18.Item(6, AltriDati).Value & "</RiferimentoData>" & vbNewLine
                                End If
                                VARText = VARText & vbTab & vbTab & vbTab & vbTab & "</AltriDatiGestionali>" & vbNewLine

                            End If
                        Next
                    End If

                    VARText = VARText & vbTab & vbTab & vbTab & "</DettaglioLinee>" & vbNewLine
                End If
            Next

            ' The summary section uses the DatiRiepilogoLinee table as scratch space: it is
            ' emptied, filled with this invoice's lines, then grouped by VAT rate with SQL.
            ' Imposte and AliquotaCassa carry the fund contribution from DataGridView5 into that
            ' grouping.
            Dim CONTA As Integer
            Dim Imposte As Double
            Imposte = 0
            Dim AliquotaCassa As String
            AliquotaCassa = ""
            Dim VARStrSpe, VARStrImp As String
            ' Nothing is summarised when DataGridView2 has no rows, but DatiBeniServizi is still
            ' closed below. The connection is opened only if it is closed. The Finally closes it
            ' in every case, so it is closed even when an exception passes on to the caller.
            If DataGridView2.RowCount > 0 Then
                If objConnectionFTPA.State = ConnectionState.Closed Then
                    objConnectionFTPA.Open()
                End If
                Try
                Dim ValoreTmp As Double
                ' Emptying the table first keeps one invoice's lines out of the next invoice's
                ' totals, because every pass over DataGridView1 reuses the same table.
                Dim SQLDel = "DELETE * FROM DatiRiepilogoLinee"
                Dim SQLLink As New OleDb.OleDbCommand(SQLDel, objConnectionFTPA)

                Dim objDrstatclientiinsert As OleDb.OleDbDataAdapter = SQLLink.ExecuteScalar()

                ' Each line of this invoice becomes one row in the table. A records whether an
                ' adjustment was found for the line: 1 when the last was SC, 2 otherwise. Below,
                ' only whether A is non-zero matters.
                For CONTA = 0 To DataGridView2.RowCount() - 1
                    Dim A As Integer
                    A = 0
                    If Me.DataGridView2.Item(1, CONTA).Value = VARConta2 Then
                        ValoreTmp = 0
                        Dim TempSpese As Double
                        ' TempSpese starts from column 20, the value inserted as Imponibile when
                        ' there is no adjustment. It gets the same treatment as PrezzoTotale,
                        ' subtracting SC amounts and adding the others; for example, 200 with an
                        ' SC row of 20 becomes 180.
                        TempSpese = CDbl(Me.DataGridView2.Item(20, CONTA).Value.ToString.Replace(".", ","))
                        Dim ImponibSp As Double
                        ImponibSp = 0
                        For VARIndexIDArticoli = 0 To DataGridView16.RowCount - 1
                            If DataGridView2.Item(1, CONTA).Value = DataGridView16.Item(1, VARIndexIDArticoli).Value And Me.DataGridView2.Item(3, CONTA).Value = DataGridView16.Item(2, VARIndexIDArticoli).Value Then
                                ValoreTmp = CDbl(DataGridView16.Item(5, VARIndexIDArticoli).Value.ToString.Replace(".", ","))
                                If DataGridView16.Item(3, VARIndexIDArticoli).Value = "SC" Then
                                    A = 1
                                    TempSpese = TempSpese - ValoreTmp
                                Else
                                    A = 2
                                    TempSpese = TempSpese + ValoreTmp
                                End If
                            End If
                        Next

                        ' Matching here is by invoice id only, so the last DataGridView5 row of
                        ' this invoice wins. Column 3 is the contribution amount and column 6 its
                        ' VAT rate.
                        For IND = 0 To Me.DataGridView5.RowCount - 1
                            If DataGridView2.Item(1, CONTA).Value = DataGridView5.Item(1, IND).Value Then
                                Imposte = DataGridView5.Item(3, IND).Value
                                AliquotaCassa = DataGridView5.Item(6, IND).Value.ToString
                            End If
                        Next

                        ' Imposte is divided by 100 here; for example, 40 becomes 0.4.
                        Imposte = Imposte / 100

                        SQLDel = "INSERT INTO DatiRiepilogoLinee (ID_Riga,ID_Fattura,NumLinea,IVA,Natura,SpeseAccessorie,Arrotondamento,Imponibile,Imposta,EsigibilitaIVA,RifNormativa) VALUES "
                        ' With an adjustment (A not 0), Imponibile is the adjusted TempSpese and
                        ' Imposta is that amount times the rate in column 12 over 100. Example:
                        ' 180 at 22 gives 39.6. With no adjustment, columns 20 and 21 are inserted
                        ' as they stand. Either way Imponibile and Imposta go in as numbers with a
                        ' dot, unquoted: a quoted '100.00' would be read as an Italian number
                        ' (10000). The amounts of the cells have a dot too, so they are read back
                        ' with the dot turned into the comma of the current culture.
                        If A <> 0 Then
                            ' Both inserted amounts come from the adjusted base, the first being
                            ' TempSpese and the second the tax ImponibSp derived from it, instead
                            ' of from columns 20 and 21.
                            VARStrSpe = NumeroConDecimali(TempSpese.ToString.Replace(",", "."))
                            ImponibSp = ((TempSpese / 100) * CDbl(DataGridView2.Item(12, CONTA).Value.ToString.Replace(".", ",")))
                            VARStrImp = NumeroConDecimali(ImponibSp.ToString.Replace(",", "."))
                            ' The numeric fields (columns 0, 1, 3, 16, 18, 19 and the two amounts) are concatenated
                            ' without quotes. Their cell text must already be a number the
                            ' database can parse, with a dot as the decimal separator. Only the
                            ' text fields have single quotes doubled.
                            SQLDel = SQLDel & "(" & DataGridView2.Item(0, CONTA).Value & "," & DataGridView2.Item(1, CONTA).Value & "," & DataGridView2.Item(3, CONTA).Value & "," & DataGridView2.Item(16, CONTA).Value & ",'" & DataGridView2.Item(17, CONTA).Value.ToString.Replace("'", "''") & "'," & DataGridView2.Item(18, CONTA).Value & "," & DataGridView2.Item(19, CONTA).Value & "," & VARStrSpe & "," & VARStrImp & ",'" & DataGridView2.Item(22, CONTA).Value.ToString.Replace("'", "''") & "','" & DataGridView2.Item(23, CONTA).Value.ToString.Replace("'", "''") & "')"
                        Else
                            ' Columns 0, 1, 3, 16, 17, 18 and 19 go into ID_Riga, ID_Fattura,
                            ' NumLinea, IVA, Natura, SpeseAccessorie and Arrotondamento, and
                            ' columns 22 and 23 into EsigibilitaIVA and RifNormativa.
                            SQLDel = SQLDel & "(" & DataGridView2.Item(0, CONTA).Value & "," & DataGridView2.Item(1, CONTA).Value & "," & DataGridView2.Item(3, CONTA).Value & "," & DataGridView2.Item(16, CONTA).Value & ",'" & DataGridView2.Item(17, CONTA).Value.ToString.Replace("'", "''") & "'," & DataGridView2.Item(18, CONTA).Value & "," & DataGridView2.Item(19, CONTA).Value & "," & DataGridView2.Item(20, CONTA).Value & "," & DataGridView2.Item(21, CONTA).Value & ",'" & DataGridView2.Item(22, CONTA).Value.ToString.Replace("'", "''") & "','" & DataGridView2.Item(23, CONTA).Value.ToString.Replace("'", "''") & "')"
                        End If

                        ' Each INSERT runs as its own command. ExecuteScalar is used here only to
                        ' execute it.
                        SQLLink = New OleDb.OleDbCommand(SQLDel, objConnectionFTPA)
                        Dim objDrstatclienti As OleDb.OleDbDataAdapter = SQLLink.ExecuteScalar()

                        A = 0
                    End If
                Next

                SQLDel = "SELECT count(*) FROM DatiRiepilogoLinee"
                Dim SqlC As New OleDb.OleDbCommand(SQLDel, objConnectionFTPA)
                Dim ReadC As OleDb.OleDbDataReader = SqlC.ExecuteReader
                ReadC.Read()
                Dim VerificaC As Integer
                ' The row count decides whether any DatiRiepilogo is written. With zero rows the
                ' whole summary is skipped.
                VerificaC = ReadC.Item(0)
                ReadC.Close()

                If VerificaC > 0 Then   ' Controllo Aliquote IVA
                    ' VerificaCA is the number of distinct rates and sets how many times ReadA is
                    ' advanced below.
                    SQLDel = "SELECT count(*) FROM (Select distinct(IVA) FROM DatiRiepilogoLinee)"
                    Dim SqlCA As New OleDb.OleDbCommand(SQLDel, objConnectionFTPA)
                    Dim ReadCA As OleDb.OleDbDataReader = SqlCA.ExecuteReader
                    ReadCA.Read()
                    Dim VerificaCA As Integer
                    VerificaCA = ReadCA.Item(0)
                    ReadCA.Close()

                    ' VerificaCAZero counts the zero-rate rows and decides whether the per-nature
                    ' breakdown runs.
                    SQLDel = "SELECT count(*) FROM DatiRiepilogoLinee WHERE IVA=0"
                    Dim SqlCAZero As New OleDb.OleDbCommand(SQLDel, objConnectionFTPA)
                    Dim ReadCAZero As OleDb.OleDbDataReader = SqlCAZero.ExecuteReader
                    ReadCAZero.Read()
                    Dim VerificaCAZero As Integer
                    VerificaCAZero = ReadCAZero.Item(0)
                    ReadCAZero.Close()

                    ' The distinct rates come back with no ORDER BY, so the order of the
                    ' DatiRiepilogo blocks is whatever the database returns.
                    SQLDel = "SELECT distinct(IVA) FROM DatiRiepilogoLinee"

                    Dim SqlAliquote As New OleDb.OleDbCommand(SQLDel, objConnectionFTPA)
                    Dim ReadA As OleDb.OleDbDataReader = SqlAliquote.ExecuteReader
                    ' One DatiRiepilogo is written for each distinct rate. The loop count comes
                    ' from the separate count query, so ReadA.Read is called exactly that many
                    ' times.
                    For ContaAliquote = 0 To VerificaCA - 1
                        VARText = VARText & vbTab & vbTab & vbTab & "<DatiRiepilogo>" & vbNewLine
                        ReadA.Read()
                        Dim VerificaNatura As Integer
                        ' For a non-zero rate, the totals are the sums for that rate.
                        ' ImponibileImporto adds the contribution only when this rate matches
                        ' AliquotaCassa, and Imposta is that base times the rate over 100. For
                        ' example, lines summing 1000 at rate 22 with no matching fund give 1000
                        ' and 220.
                        If ReadA.Item(0) <> 0 Then
                            SQLDel = "SELECT SUM(SpeseAccessorie),SUM(Arrotondamento),SUM(Imponibile),SUM(Imposta) FROM DatiRiepilogoLinee WHERE IVA=" & ReadA.Item(0)
                            Dim SQLRiep As New OleDb.OleDbCommand(SQLDel, objConnectionFTPA)
                            Dim ReaRiep As OleDb.OleDbDataReader = SQLRiep.ExecuteReader

                            ReaRiep.Read()
                            ' The rate is formatted by NumeroConDecimali for the element, while
                            ' the raw reader value is what goes into the WHERE clause above.
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<AliquotaIVA>" & NumeroConDecimali(ReadA.Item(0)) & "</AliquotaIVA>" & vbNewLine

                            ' SpeseAccessorie and Arrotondamento are left out when their sums
                            ' format to "0.00".
                            If NumeroConDecimali(ReaRiep.Item(0)) <> "0.00" Then
                                VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<SpeseAccessorie>" & NumeroConDecimali(ReaRiep.Item(0)) & "</SpeseAccessorie>" & vbNewLine
                            End If
                            If NumeroConDecimali(ReaRiep.Item(1)) <> "0.00" Then
                                VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<Arrotondamento>" & NumeroConDecimali(ReaRiep.Item(1)) & "</Arrotondamento>" & vbNewLine
                            End If

                            Dim ImposteAliquota As Double
                            ImposteAliquota = 0
                            ' Only one rate can receive the contribution: the one whose formatted
                            ' value equals the formatted AliquotaCassa. ImposteAliquota is reset
                            ' to 0 for each rate, so every other rate gets nothing added.
                            If NumeroConDecimali(ReadA.Item(0)) = NumeroConDecimali(AliquotaCassa) Then
                                ImposteAliquota = Imposte
                            End If
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<ImponibileImporto>" & NumeroConDecimali(ReaRiep.Item(2) + ImposteAliquota) & "</ImponibileImporto>" & vbNewLine
                            ' Imposta is computed from the summed Imponibile plus contribution and
                            ' then formatted. The summed Imposta column read into ReaRiep is not
                            ' used in this branch.
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<Imposta>" & NumeroConDecimali(((ReaRiep.Item(2) + ImposteAliquota) / 100 * ReadA.Item(0))) & "</Imposta>" & vbNewLine

                            '********* ESIGIBILITÀ, RIFERIMENTO NORMATIVO

                            SQLDel = "SELECT EsigibilitaIVA,RifNormativa FROM DatiRiepilogoLinee WHERE IVA=" & ReadA.Item(0)
                            ' EsigibilitaIVA and RiferimentoNormativo come from a single Read, so
                            ' only the first row the query returns for this rate is used. Each is
                            ' written only when non-empty.
                            Dim SQLRiepEsi As New OleDb.OleDbCommand(SQLDel, objConnectionFTPA)
                            Dim ReaRiepEsi As OleDb.OleDbDataReader = SQLRiepEsi.ExecuteReader
                            ReaRiepEsi.Read()
                            If ReaRiepEsi.Item(0) <> "" Then
                                VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<EsigibilitaIVA>" & ReaRiepEsi.Item(0) & "</EsigibilitaIVA>" & vbNewLine
                            End If
                            If ReaRiepEsi.Item(1) <> "" Then
                                VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<RiferimentoNormativo>" & ReaRiepEsi.Item(1) & "</RiferimentoNormativo>" & vbNewLine
                            End If
                            ReaRiepEsi.Close()

                            ReaRiep.Close()

                        Else
                            ' For the zero rate, rows are grouped again by Natura, and each nature
                            ' gets its own AliquotaIVA 0.00, Natura and totals. VerificaNatura
                            ' counts the distinct natures and limits the ReadAN loop, in the same
                            ' way VerificaCA limits ReadA.
                            If VerificaCAZero > 0 Then
                                SQLDel = "SELECT count(*) FROM (Select distinct(Natura) FROM DatiRiepilogoLinee WHERE IVA=0)"

                                Dim SqlNatura As New OleDb.OleDbCommand(SQLDel, objConnectionFTPA)
                                Dim ReadN As OleDb.OleDbDataReader = SqlNatura.ExecuteReader
                                ReadN.Read()
                                VerificaNatura = ReadN.Item(0)
                                ReadN.Close()

                                ' The distinct natures are read in the order the database returns
                                ' them, one ReadAN.Read for each counted nature.
                                SQLDel = "SELECT distinct(Natura) FROM DatiRiepilogoLinee WHERE IVA=0"

                                Dim SqlAliquoteN As New OleDb.OleDbCommand(SQLDel, objConnectionFTPA)
                                Dim ReadAN As OleDb.OleDbDataReader = SqlAliquoteN.ExecuteReader

                                For ContaNatura = 0 To VerificaNatura - 1
                                    ReadAN.Read()
                                    ' The nature is put in quotes with its apostrophes doubled,
                                    ' unlike the numeric rate in the non-zero branch.
                                    SQLDel = "SELECT SUM(SpeseAccessorie),SUM(Arrotondamento),SUM(Imponibile),SUM(Imposta) FROM DatiRiepilogoLinee WHERE IVA=0 AND Natura='" & ReadAN.Item(0).ToString.Replace("'", "''") & "'"
                                    Dim SQLRiep As New OleDb.OleDbCommand(SQLDel, objConnectionFTPA)
                                    Dim ReaRiep As OleDb.OleDbDataReader = SQLRiep.ExecuteReader

                                    ReaRiep.Read()
                                    ' The rate is written as the fixed text 0.00, not taken from
                                    ' the reader.
                                    VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<AliquotaIVA>0.00</AliquotaIVA>" & vbNewLine
                                    VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<Natura>" & ReadAN.Item(0) & "</Natura>" & vbNewLine
                                    If NumeroConDecimali(ReaRiep.Item(0)) <> "0.00" Then
                                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<SpeseAccessorie>" & NumeroConDecimali(ReaRiep.Item(0)) & "</SpeseAccessorie>" & vbNewLine
                                    End If
                                    If NumeroConDecimali(ReaRiep.Item(1)) <> "0.00" Then
                                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<Arrotondamento>" & NumeroConDecimali(ReaRiep.Item(1)) & "</Arrotondamento>" & vbNewLine
                                    End If
                                    ' ImponibileImporto is the plain sum for the nature. No fund
                                    ' contribution is added here.
                                    VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<ImponibileImporto>" & NumeroConDecimali(ReaRiep.Item(2)) & "</ImponibileImporto>" & vbNewLine
                                    VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<Imposta>" & NumeroConDecimali((ReaRiep.Item(3) - ((Imposte / 100) * ReadA.Item(0))) / 10000) & "</Imposta>" & vbNewLine

                                    '********* ESIGIBILITÀ, RIFERIMENTO NORMATIVO

                                    SQLDel = "SELECT EsigibilitaIVA,RifNormativa FROM DatiRiepilogoLinee WHERE IVA=0 AND Natura='" & ReadAN.Item(0).ToString.Replace("'", "''") & "'"
                                    Dim SQLRiepEsi As New OleDb.OleDbCommand(SQLDel, objConnectionFTPA)
                                    Dim ReaRiepEsi As OleDb.OleDbDataReader = SQLRiepEsi.ExecuteReader
                                    ReaRiepEsi.Read()
                                    If ReaRiepEsi.Item(0) <> "" Then
                                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<EsigibilitaIVA>" & ReaRiepEsi.Item(0) & "</EsigibilitaIVA>" & vbNewLine
                                    End If
                                    If ReaRiepEsi.Item(1) <> "" Then
                                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<RiferimentoNormativo>" & ReaRiepEsi.Item(1) & "</RiferimentoNormativo>" & vbNewLine
                                    End If
                                    ' Each inner reader is closed before the next query on the
                                    ' same connection. ReadAN is closed after all natures and
                                    ' ReadA after all rates.
                                    ReaRiepEsi.Close()
                                    ReaRiep.Close()
                                Next
                                ReadAN.Close()
                            End If

                        End If

                        VARText = VARText & vbTab & vbTab & vbTab & "</DatiRiepilogo>" & vbNewLine

                    Next

                    ReadA.Close()

                End If

                Finally
                    If objConnectionFTPA.State = ConnectionState.Open Then objConnectionFTPA.Close()
                End Try
            End If
            ' DatiBeniServizi is closed even when no lines and no summary were produced.
            VARText = VARText & vbTab & vbTab & "</DatiBeniServizi>" & vbNewLine

            ' Each DataGridView19 row of this invoice gives a separate DatiVeicoli with Data and
            ' TotalePercorso.
            If DataGridView19.RowCount > 0 Then    'DatiVeicoli
                For VARIndexID = 0 To DataGridView19.RowCount - 1
                    If DataGridView19.Item(1, VARIndexID).Value = VARConta2 Then
                        VARText = VARText & vbTab & vbTab & "<DatiVeicoli>" & vbNewLine
                        VARText = VARText & vbTab & vbTab & vbTab & "<Data>" & DataGridView19.Item(2, VARIndexID).Value & "</Data>" & vbNewLine
                        VARText = VARText & vbTab & vbTab & vbTab & "<TotalePercorso>" & DataGridView19.Item(3, VARIndexID).Value & "</TotalePercorso>" & vbNewLine
                        VARText = VARText & vbTab & vbTab & "</DatiVeicoli>" & vbNewLine
                    End If
                Next
            End If
            ' For payment data, only the first DataGridView21 row of this invoice is used (Exit
            ' For), and it gives exactly one DettaglioPagamento. Dates are skipped when they show
            ' the mask, GiorniTerminiPagamento when it reads "0", and amounts when they read
            ' "0.00".
            If DataGridView21.RowCount > 0 Then    'DatiPagamento
                For VARIndexID = 0 To DataGridView21.RowCount - 1
                    If DataGridView21.Item(1, VARIndexID).Value = VARConta2 Then
                        VARText = VARText & vbTab & vbTab & "<DatiPagamento>" & vbNewLine
                        VARText = VARText & vbTab & vbTab & vbTab & "<CondizioniPagamento>" & DataGridView21.Item(2, VARIndexID).Value & "</CondizioniPagamento>" & vbNewLine
                        VARText = VARText & vbTab & vbTab & vbTab & "<DettaglioPagamento>" & vbNewLine
                        If DataGridView21.Item(3, VARIndexID).Value <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<Beneficiario>" & DataGridView21.Item(3, VARIndexID).Value & "</Beneficiario>" & vbNewLine
                        End If
                        ' ModalitaPagamento is always written. Column 4 also decides below whether
                        ' the receipt fields are considered.
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<ModalitaPagamento>" & DataGridView21.Item(4, VARIndexID).Value & "</ModalitaPagamento>" & vbNewLine
                        If DataGridView21.Item(5, VARIndexID).Value <> "AAAA-MM-GG" Then
                            VARText = VARText & vbTab & vbTab & vbTab & "<DataRiferimentoTerminiPagamento>" & DataGridView21.Item(5, VARIndexID).Value & "</DataRiferimentoTerminiPagamento>" & vbNewLine
                        End If
                        If DataGridView21.Item(6, VARIndexID).Value <> "0" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<GiorniTerminiPagamento>" & DataGridView21.Item(6, VARIndexID).Value & "</GiorniTerminiPagamento>" & vbNewLine
                        End If
                        ' The due date test strips the mask first, so both an empty cell and an
                        ' untouched mask count as missing.
                        If DataGridView21.Item(7, VARIndexID).Value.ToString.Replace("AAAA-MM-GG", "") <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<DataScadenzaPagamento>" & DataGridView21.Item(7, VARIndexID).Value & "</DataScadenzaPagamento>" & vbNewLine
                        End If
                        ' ImportoPagamento is always written, with any comma turned into a dot.
                        VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<ImportoPagamento>" & DataGridView21.Item(8, VARIndexID).Value.ToString.Replace(",", ".") & "</ImportoPagamento>" & vbNewLine

                        If DataGridView21.Item(9, VARIndexID).Value <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<CodUfficioPostale>" & DataGridView21.Item(9, VARIndexID).Value & "</CodUfficioPostale>" & vbNewLine
                        End If
                        ' The four Quietanza fields are considered only when ModalitaPagamento in
                        ' column 4 is neither MP01 nor MP16. Otherwise they are left out even if
                        ' filled.
                        If DataGridView21.Item(4, VARIndexID).Value <> "MP01" And DataGridView21.Item(4, VARIndexID).Value <> "MP16" Then
                            If DataGridView21.Item(10, VARIndexID).Value <> "" Then
                                VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<CognomeQuietanza>" & DataGridView21.Item(10, VARIndexID).Value & "</CognomeQuietanza>" & vbNewLine
                            End If
                            If DataGridView21.Item(11, VARIndexID).Value <> "" Then
                                VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<NomeQuietanza>" & DataGridView21.Item(11, VARIndexID).Value & "</NomeQuietanza>" & vbNewLine
                            End If
                            If DataGridView21.Item(12, VARIndexID).Value <> "" Then
                                VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<CFquietanza>" & DataGridView21.Item(12, VARIndexID).Value & "</CFquietanza>" & vbNewLine
                            End If
                            If DataGridView21.Item(13, VARIndexID).Value <> "" Then
                                VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<TitoloQuietanza>" & DataGridView21.Item(13, VARIndexID).Value & "</TitoloQuietanza>" & vbNewLine
                            End If
                        End If
                        ' The bank fields in columns 14 to 18 are each written only when
                        ' non-empty, in the order the schema lists them.
                        If DataGridView21.Item(14, VARIndexID).Value <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<IstitutoFinanziario>" & DataGridView21.Item(14, VARIndexID).Value & "</IstitutoFinanziario>" & vbNewLine
                        End If
                        If DataGridView21.Item(15, VARIndexID).Value <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<IBAN>" & DataGridView21.Item(15, VARIndexID).Value & "</IBAN>" & vbNewLine
                        End If
                        If DataGridView21.Item(16, VARIndexID).Value <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<ABI>" & DataGridView21.Item(16, VARIndexID).Value & "</ABI>" & vbNewLine
                        End If
                        If DataGridView21.Item(17, VARIndexID).Value <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<CAB>" & DataGridView21.Item(17, VARIndexID).Value & "</CAB>" & vbNewLine
                        End If
                        If DataGridView21.Item(18, VARIndexID).Value <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<BIC>" & DataGridView21.Item(18, VARIndexID).Value & "</BIC>" & vbNewLine
                        End If
                        ' The early-payment discount and the penalty are skipped at "0.00", and
                        ' their dates at the mask.
                        If DataGridView21.Item(19, VARIndexID).Value <> "0.00" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<ScontoPagamentoAnticipato>" & DataGridView21.Item(19, VARIndexID).Value & "</ScontoPagamentoAnticipato>" & vbNewLine
                        End If
                        If DataGridView21.Item(20, VARIndexID).Value <> "AAAA-MM-GG" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<DataLimitePagamentoAnticipato>" & DataGridView21.Item(20, VARIndexID).Value & "</DataLimitePagamentoAnticipato>" & vbNewLine
                        End If
                        If DataGridView21.Item(21, VARIndexID).Value <> "0.00" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<PenalitaPagamentiRitardati>" & DataGridView21.Item(21, VARIndexID).Value & "</PenalitaPagamentiRitardati>" & vbNewLine
                        End If
                        If DataGridView21.Item(22, VARIndexID).Value <> "AAAA-MM-GG" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<DataDecorrenzaPenale>" & DataGridView21.Item(22, VARIndexID).Value & "</DataDecorrenzaPenale>" & vbNewLine
                        End If
                        If DataGridView21.Item(23, VARIndexID).Value <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & vbTab & "<CodicePagamento>" & DataGridView21.Item(23, VARIndexID).Value & "</CodicePagamento>" & vbNewLine
                        End If
                        VARText = VARText & vbTab & vbTab & vbTab & "</DettaglioPagamento>" & vbNewLine
                        VARText = VARText & vbTab & vbTab & "</DatiPagamento>" & vbNewLine
                        Exit For
                    End If
                Next
            End If
            ' Each DataGridView22 row of this invoice becomes one Allegati.
            If DataGridView22.RowCount > 0 Then    'Allegati
                For VARIndexID = 0 To DataGridView22.RowCount - 1
                    If DataGridView22.Item(1, VARIndexID).Value = VARConta2 Then
                        VARText = VARText & vbTab & vbTab & "<Allegati>" & vbNewLine
                        VARText = VARText & vbTab & vbTab & vbTab & "<NomeAttachment>" & DataGridView22.Item(3, VARIndexID).Value & "</NomeAttachment>" & vbNewLine
                        VARText = VARText & vbTab & vbTab & vbTab & "<AlgoritmoCompressione>" & DataGridView22.Item(4, VARIndexID).Value & "</AlgoritmoCompressione>" & vbNewLine
                        If DataGridView22.Item(5, VARIndexID).Value <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & "<FormatoAttachment>" & DataGridView22.Item(5, VARIndexID).Value & "</FormatoAttachment>" & vbNewLine
                        End If
                        If DataGridView22.Item(6, VARIndexID).Value <> "" Then
                            VARText = VARText & vbTab & vbTab & vbTab & "<DescrizioneAttachment>" & DataGridView22.Item(6, VARIndexID).Value & "</DescrizioneAttachment>" & vbNewLine
                        End If
                        ' The attachment content in column 2 is written last, after the optional
                        ' format and description.
                        VARText = VARText & vbTab & vbTab & vbTab & "<Attachment>" & DataGridView22.Item(2, VARIndexID).Value & "</Attachment>" & vbNewLine
                        VARText = VARText & vbTab & vbTab & "</Allegati>" & vbNewLine
                    End If
                Next
            End If

            VARText = VARText & vbTab & "</FatturaElettronicaBody>" & vbNewLine

        Next    'Fine prima articoli Fattura

        ' The root element closes after the last body.
        VARText = VARText & "</p:FatturaElettronica>" & vbNewLine

        ' When Principale.TextBox7 does not read exactly "SI", the generated XML is thrown away
        ' and replaced by a fixed notice. All the work above, database writes included, has
        ' already been done by then.
        If Principale.TextBox7.Text <> "SI" Then
            VARText = "Funzione possibile solo con" & vbNewLine & "l'acquisto del modulo" & vbNewLine & Chr(34) & "Fatturazione Plus" & Chr(34) & "."
        End If
        ' The result leaves the method only through VARTextbox172; the Sub returns nothing.
        VARTextbox172 = VARText
    End Sub


End Class
