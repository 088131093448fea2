Imports System.Reflection

''' <summary>
''' The FatturaPA v1.2 form: an invoice entered through its panels (header, general data, lines,
''' payment) and the previews built from it.
''' </summary>
Public Class FatturePA12Test
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Ui(Sub()
               If Application.OpenForms("FatturePA12") IsNot Nothing Then Application.OpenForms("FatturePA12").Close()
           End Sub)
    End Sub

    ' The form as the menu opens it, on the company data of a shop.
    Private Shared Function Apri() As FatturePA12
        Pronto()
        If CLng(Valore("SELECT count(*) FROM DatiFatture")) = 0 Then
            Esegui("INSERT INTO DatiFatture (ID,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo,Nota,Provincia,Comune,REAUfficio,REANumero,REAStatoLiquidazione,ProgressivoInvio) " &
                   "VALUES (1,'Rossi Parrucchieri SRL','Via Emilia','12','40100','Bologna','IT','01234567890','01234567890','','','','BO','Bologna','','','LS','')")
        End If
        Ui(Sub() My.Forms.Principale.FattureElettronichePAToolStripMenuItem.PerformClick())
        Messaggi()
        Return Ui(Function()
                      Dim f = My.Forms.FatturePA12
                      f.TextBox57.Text = "1"
                      f.TextBox147.Text = Date.Today.Year.ToString()
                      Return f
                  End Function)
    End Function

    ' The tab pages that hold a control are brought to the front, as a user does before using it.
    Private Shared Sub Mostra(campo As Control)
        Dim c As Control = campo
        While c IsNot Nothing
            If TypeOf c Is TabPage Then CType(c.Parent, TabControl).SelectedTab = CType(c, TabPage)
            c = c.Parent
        End While
    End Sub

    Private Shared Sub Premi(b As Button)
        Mostra(b)
        b.PerformClick()
    End Sub

    ' A line typed in the line panel with its share of the VAT summary, then added.
    Private Shared Sub Linea(f As FatturePA12, numero As String, descrizione As String, qta As String, prezzo As String, totale As String, aliquota As String)
        f.TextBox167.Text = numero
        f.TextBox156.Text = descrizione
        f.TextBox157.Text = qta
        f.TextBox158.Text = "NR"
        f.TextBox162.Text = prezzo
        f.TextBox165.Text = totale
        f.TextBox166.Text = aliquota
        f.TextBox183.Text = aliquota
        f.TextBox180.Text = totale
        f.ComboBox29.SelectedItem = "I"
        Premi(f.Button12)
    End Sub

    ' Both previews as the save builds them.
    Private Shared Function Anteprime(f As FatturePA12) As String()
        f.GetType().GetMethod("AggiornaVisulizzazioni2", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, Nothing)
        Return {f.TextBox2.Text, f.TextBox172.Text}
    End Function

    <Fact>
    Public Sub FatturaPA_LineeConDueAliquotePagamentoEAnteprima()
        Dim f = Apri()
        Dim testi = Ui(Function()
                           ' Header: sender, seller's tax regime, the public administration.
                           f.ComboBox1.Text = "IT"
                           f.TextBox3.Text = "01234567890"
                           f.TextBox5.Text = "FPA12"
                           f.TextBox6.Text = "UFABCD"
                           f.RadioButton1.Checked = True
                           f.ComboBox61.SelectedIndex = 0
                           f.ComboBox7.Text = "IT"
                           f.TextBox56.Text = "00221940364"
                           f.RadioButton5.Checked = True
                           f.TextBox54.Text = "Comune di Modena"
                           ' General data of invoice 1.
                           f.TextBox41.Text = "1"
                           f.ComboBox11.SelectedItem = "TD01"
                           f.ComboBox12.Text = "EUR"
                           f.TextBox74.Text = Date.Today.Year & "-03-05"
                           f.TextBox87.Text = "219.80"
                           Premi(f.Button15)
                           ' Two lines with different VAT rates, a discount of 10.00 on the first.
                           Linea(f, "1", "Taglio", "2.00", "50.00", "100.00", "22.00")
                           Linea(f, "2", "Shampoo", "1.00", "100.00", "100.00", "10.00")
                           f.CheckBox22.Checked = True
                           f.ComboBox27.SelectedItem = "1"
                           f.ComboBox21.SelectedItem = "SC"
                           f.TextBox163.Text = "10.00"
                           Premi(f.Button10)
                           ' A payment by bank transfer.
                           f.ComboBox30.SelectedItem = "TP02"
                           f.ComboBox31.SelectedItem = "MP05 bonifico"
                           f.TextBox190.Text = "219.80"
                           Premi(f.Button21)
                           Return Anteprime(f)
                       End Function)
        Assert.Equal(Enumerable.Repeat("Dati Inseriti.", 5), Messaggi())
        Dim chiaro = testi(0)
        Assert.Contains("Nr. Linea: 1" & vbCrLf & "        Descrizione bene/servizio: Taglio", chiaro)
        Assert.Contains("Nr. Linea: 2" & vbCrLf & "        Descrizione bene/servizio: Shampoo", chiaro)
        Assert.Contains("Valore totale: 90.00", chiaro)
        Assert.Contains("Aliquota IVA (%): 22.00" & vbCrLf & "    Totale imponibile/importo: 90.00" & vbCrLf & "    Totale imposta: 19.80", chiaro)
        Assert.Contains("Aliquota IVA (%): 10.00" & vbCrLf & "    Totale imponibile/importo: 100.00" & vbCrLf & "    Totale imposta: 10.00", chiaro)
        Assert.Contains("Modalità pagamento:MP05", chiaro)
        ' Without the "Fatturazione Plus" module the XML preview stays refused.
        Assert.StartsWith("Funzione possibile solo con", testi(1))
    End Sub

    ' With the module: a buyer's tax representative, Art. 73, a pension fund at 22% on an invoice
    ' with lines at 22% and 10%, a work-progress phase and a description with an ampersand. The
    ' XML must be well-formed, and the fund counts only in the summary of its own rate.
    <Fact>
    Public Sub FatturaPA_CassaRappresentanteSalEArt73NellXmlENellAnteprima()
        Dim f = Apri()
        Dim modulo = Ui(Function() My.Forms.Principale.TextBox7.Text)
        Dim testi As String()
        Try
            Ui(Sub() My.Forms.Principale.TextBox7.Text = "SI")
            testi = Ui(Function()
                           f.ComboBox1.Text = "IT"
                           f.TextBox3.Text = "01234567890"
                           f.TextBox5.Text = "FPA12"
                           f.TextBox6.Text = "UFABCD"
                           f.RadioButton1.Checked = True
                           f.ComboBox61.SelectedIndex = 0
                           f.ComboBox7.Text = "IT"
                           f.TextBox56.Text = "00221940364"
                           f.RadioButton5.Checked = True
                           f.TextBox54.Text = "Comune di Modena"
                           f.CheckBox30.Checked = True
                           f.ComboBox34.Text = "IT"
                           f.TextBox222.Text = "09876543210"
                           f.RadioButton13.Checked = True
                           f.TextBox220.Text = "Rappresentanze Srl"
                           f.TextBox41.Text = "1"
                           f.ComboBox11.SelectedItem = "TD01"
                           f.ComboBox12.Text = "EUR"
                           f.TextBox74.Text = Date.Today.Year & "-03-05"
                           f.CheckBox12.Checked = True
                           Premi(f.Button15)
                           f.CheckBox10.Checked = True
                           f.ComboBox16.SelectedIndex = 0
                           f.TextBox83.Text = "4.00"
                           f.TextBox82.Text = "4.00"
                           f.TextBox81.Text = "100.00"
                           f.TextBox84.Text = "22.00"
                           Premi(f.Button14)
                           Linea(f, "1", "Taglio & piega", "2.00", "50.00", "100.00", "22.00")
                           Linea(f, "2", "Shampoo", "1.00", "100.00", "100.00", "10.00")
                           f.CheckBox22.Checked = True
                           f.ComboBox27.SelectedItem = "1"
                           f.ComboBox21.SelectedItem = "SC"
                           f.TextBox163.Text = "10.00"
                           Premi(f.Button10)
                           f.CheckBox18.Checked = True
                           f.TextBox123.Text = "3"
                           Premi(f.Button7)
                           Return Anteprime(f)
                       End Function)
        Finally
            Ui(Sub() My.Forms.Principale.TextBox7.Text = modulo)
        End Try
        Dim xml As New Xml.XmlDocument()
        xml.LoadXml(testi(1))
        Dim riepilogo = xml.SelectNodes("//DatiRiepilogo").Cast(Of Xml.XmlNode)().Select(Function(n) n("AliquotaIVA").InnerText & " " & n("ImponibileImporto").InnerText & " " & n("Imposta").InnerText)
        Dim chiaro = testi(0)
        Assert.Multiple(
            Sub() Assert.Equal("Rappresentanze Srl", xml.SelectSingleNode("//RappresentanteFiscale/DatiAnagrafici/Anagrafica/Denominazione")?.InnerText),
            Sub() Assert.Equal("SI", xml.SelectSingleNode("//DatiGeneraliDocumento/Art73")?.InnerText),
            Sub() Assert.Equal("3", xml.SelectSingleNode("//DatiSAL/RiferimentoFase")?.InnerText),
            Sub() Assert.Equal("Taglio & piega", xml.SelectSingleNode("//DettaglioLinee/Descrizione")?.InnerText),
            Sub() Assert.Equal({"22.00 94.00 20.68", "10.00 100.00 10.00"}, riepilogo),
            Sub() Assert.Contains("Aliquota IVA (%): 22.00" & vbCrLf & "    Totale imponibile/importo: 94.00" & vbCrLf & "    Totale imposta: 20.68", chiaro),
            Sub() Assert.Contains("Aliquota IVA (%): 10.00" & vbCrLf & "    Totale imponibile/importo: 100.00" & vbCrLf & "    Totale imposta: 10.00", chiaro),
            Sub() Assert.Contains("Riferimento Fase: 3" & vbCrLf, chiaro),
            Sub() Assert.Single(Text.RegularExpressions.Regex.Matches(chiaro, "Dati relativi alle linee di dettaglio della fornitura")))
    End Sub

    ' Two invoices saved as one document, with the module: each becomes an invoice of Fatture, the
    ' numbering with an apostrophe in its heading line and the two document discounts summed.
    <Fact>
    Public Sub FatturaPA_SalvaDueFattureConDueScontiDelDocumento()
        ' On new databases: the invoices saved by a test before would share the numbers.
        NuoviDatabase()
        Dim f = Apri()
        Dim modulo = Ui(Function() My.Forms.Principale.TextBox7.Text)
        Try
            Ui(Sub() My.Forms.Principale.TextBox7.Text = "SI")
            Ui(Sub()
                   f.ComboBox61.SelectedIndex = 0
                   f.ComboBox7.Text = "IT"
                   f.TextBox56.Text = "00221940364"
                   f.TextBox54.Text = "Comune di Modena"
                   For Each n In {"1", "2"}
                       f.TextBox41.Text = n
                       f.ComboBox11.SelectedItem = "TD01"
                       f.TextBox74.Text = Date.Today.Year & "-03-0" & n
                       f.TextBox75.Text = n
                       f.TextBox339.Text = If(n = "1", "PA", "L'A")
                       Premi(f.Button15)
                       Linea(f, "1", "Taglio " & n, "1.00", "100.00", "100.00", "22.00")
                   Next
                   f.TextBox41.Text = "1"
                   f.CheckBox11.Checked = True
                   For Each importo In {"5.00", "3.00"}
                       f.ComboBox18.SelectedItem = "SC"
                       f.TextBox89.Text = importo
                       Premi(f.Button1)
                   Next
               End Sub)
            Messaggi()
            Risposte(MsgBoxResult.Yes)
            Ui(Sub() Premi(f.Button51))
        Finally
            Ui(Sub() My.Forms.Principale.TextBox7.Text = modulo)
        End Try
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Assert.Equal("1/PA,2/L'A", Valore("SELECT group_concat(Numero||'/'||Numerazione) FROM (SELECT * FROM Fatture ORDER BY Numero)"))
        Assert.Equal(1L, Valore("SELECT count(*) FROM ContenutoFattura WHERE Descrizione='Fattura Elettronica N°2/L''A Anno:" & Date.Today.Year & "'"))
        Assert.Equal(-8.0, CDbl(Valore("SELECT PrezzoUni FROM ContenutoFattura WHERE Descrizione='Sconto/Maggiorazione Totale'")))
    End Sub

    ' The invoices typed in the general data panel, each with one line, as the save test types them.
    Private Shared Sub InserisciFatture(f As FatturePA12, ParamArray numeri As String())
        f.ComboBox61.SelectedIndex = 0
        f.ComboBox7.Text = "IT"
        f.TextBox56.Text = "00221940364"
        f.TextBox54.Text = "Comune di Modena"
        For Each n In numeri
            f.TextBox41.Text = n
            f.ComboBox11.SelectedItem = "TD01"
            f.TextBox74.Text = Date.Today.Year & "-03-0" & n
            f.TextBox75.Text = n
            Premi(f.Button15)
            Linea(f, "1", "Taglio " & n, "1.00", "100.00", "100.00", "22.00")
        Next
    End Sub

    ' A document of two invoices saved and then saved again as a change (its saved invoices removed
    ' first), each invoice stored with its sections; then a second document whose second invoice
    ' has a causale longer than its field: the save stops there, leaving no part of that invoice.
    <Fact>
    Public Sub FatturaPA_RisalvataEInterrottaSenzaMezzaFattura()
        NuoviDatabase()
        Dim f = Apri()
        Dim modulo = Ui(Function() My.Forms.Principale.TextBox7.Text)
        Dim conta = Function(tabella As String) CLng(Valore("SELECT count(*) FROM FattureElettronichePA12" & tabella))
        Dim sezioni = {"", "IntestazioneSalvaDT", "IntestazioneSalvaCC", "CorpoSalvaDatiGeneraliDG", "CorpoSalvaDatiBeniServiziDL"}
        Try
            Ui(Sub() My.Forms.Principale.TextBox7.Text = "SI")
            Ui(Sub() InserisciFatture(f, "1", "2"))
            For Each volta In {1, 2}
                Risposte(MsgBoxResult.Yes)
                Ui(Sub() Premi(f.Button51))
            Next
            Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
            Assert.Equal(2L, Valore("SELECT count(*) FROM Fatture"))
            Assert.Equal({2L, 2L, 2L, 2L, 2L}, sezioni.Select(conta))
            Ui(Sub() f.Close())
            f = Apri()
            Ui(Sub()
                   f.TextBox57.Text = "2"
                   InserisciFatture(f, "3")
                   f.TextBox91.Text = New String("x"c, 300)
                   InserisciFatture(f, "4")
               End Sub)
            Risposte(MsgBoxResult.Yes)
            Dim errore = Assert.ThrowsAny(Of Exception)(Sub() Ui(Sub() Premi(f.Button51)))
            Assert.Contains("troppo piccolo", errore.Message)
            Assert.Equal({3L, 3L, 3L, 3L, 3L}, sezioni.Select(conta))
        Finally
            Ui(Sub() My.Forms.Principale.TextBox7.Text = modulo)
            NuoviDatabase()
        End Try
    End Sub

    ' Payment data entered again for the same invoice with an ABI code of the wrong length: the
    ' overwrite is refused and the payment entered before stays.
    <Fact>
    Public Sub FatturaPA_PagamentoSovrascrittoConDatiErratiRestaQuelloDiPrima()
        Dim f = Apri()
        Dim importi = Ui(Function()
                             f.TextBox41.Text = "1"
                             For Each abi In {"", "123"}
                                 f.ComboBox30.SelectedIndex = -1
                                 f.ComboBox31.SelectedIndex = -1
                                 f.ComboBox30.SelectedItem = "TP02"
                                 f.ComboBox31.SelectedItem = "MP05 bonifico"
                                 f.TextBox190.Text = If(abi = "", "219.80", "100.00")
                                 f.TextBox197.Text = abi
                                 If abi <> "" Then Risposte(MsgBoxResult.Yes)
                                 Premi(f.Button21)
                             Next
                             Return f.DataGridView21.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(8).Value)).ToArray()
                         End Function)
        Assert.Equal("Attenzione! I dati non sono corretti, controllare e riprovare.", Messaggi().Last())
        Assert.Equal({"219.80"}, importi)
    End Sub

    ' A DDT without its number is refused, and a DDT added after a removal takes a number of its own.
    <Fact>
    Public Sub FatturaPA_DDTSenzaDatiRifiutatoENumeroNuovoDopoUnaRimozione()
        Dim f = Apri()
        Dim ddt = Ui(Function()
                         f.TextBox41.Text = "1"
                         ClicDestro(f, f.DataGridView10, -1)
                         f.CheckBox19.Checked = True
                         For Each n In {"10", "11", "", "12"}
                             If n = "12" Then
                                 Mostra(f.DataGridView13)
                                 f.DataGridView13.CurrentCell = f.DataGridView13.Item(0, 0)
                                 Risposte(MsgBoxResult.Yes)
                                 ClicDestro(f, f.DataGridView13, 0)
                             End If
                             If n <> "" Then
                                 f.TextBox129.Text = n
                                 f.TextBox127.Text = Date.Today.Year & "-03-01"
                             End If
                             Premi(f.Button8)
                         Next
                         Return f.DataGridView13.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(3).Value) & "/" & CStr(r.Cells(2).Value)).ToArray()
                     End Function)
        Assert.Equal({"Dati Inseriti.", "Dati Inseriti.", "Dati insufficienti!"}, Messaggi().Take(3))
        Assert.Equal({"11/2", "12/3"}, ddt)
    End Sub

    ' A right click on a row of a grid (row -1: its header), as the grid reports it to the form.
    Private Shared Sub ClicDestro(f As FatturePA12, griglia As DataGridView, riga As Integer)
        f.GetType().GetMethod(griglia.Name & "_CellMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, {griglia, New DataGridViewCellMouseEventArgs(0, riga, 1, 1, New MouseEventArgs(MouseButtons.Right, 1, 1, 1, 0))})
    End Sub

    <Fact>
    Public Sub FatturaPA_RegoleDeiCampiDelCorpo()
        Dim f = Apri()
        Dim stato = Ui(Function()
                           ' A line without its description is not added.
                           f.TextBox41.Text = "1"
                           f.TextBox167.Text = "1"
                           Premi(f.Button12)
                           ' Amounts: the "0.00" left by a reset is cleared on entry, two decimals after a dot on leaving.
                           Dim evento = Function(nome As String, campo As TextBox)
                                            f.GetType().GetMethod(nome, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, {campo, EventArgs.Empty})
                                            Return campo.Text
                                        End Function
                           Dim entrato = evento("Importo_Enter", f.TextBox162)
                           f.TextBox162.Text = "100,5"
                           Dim uscito = evento("Importo_Leave", f.TextBox162)
                           f.TextBox165.Text = "abc"
                           Dim nonNumero = evento("Importo_Leave", f.TextBox165)
                           ' A check box opens its panel and closes it again.
                           f.CheckBox13.Checked = True
                           Dim aperto = f.Panel25.Enabled
                           f.CheckBox13.Checked = False
                           Return {f.DataGridView2.RowCount.ToString(), entrato, uscito, nonNumero, aperto.ToString(), f.Panel25.Enabled.ToString()}
                       End Function)
        Assert.Equal({"Dati insufficienti per l'inserimento. (Fattura;Numero linea;Descrizione)"}, Messaggi())
        Assert.Equal({"0", "", "100.50", "0.00", "True", "False"}, stato)
    End Sub

    <Fact>
    Public Sub FatturaPA_ClientiDallAnagraficaConPaeseENomi()
        Pronto()
        Dim campi = "RagioneSociale,Cognome,Nome,CodiceFiscale,DataNascita,Sesso,ResCitta,ResVia,ResN,ResCap,ResStato,DomCitta,DomVia,DomN,DomCap,DomStato,Piva,Mail1,Mail2,Tel1,Tel2,Fax1,Fax2,Cell1,Cell2,Nota1,Nota2,Nota3,Nota4,Data,ResProvincia,DomProvincia"
        Esegui("INSERT INTO Anagrafica (" & campi & ") VALUES ('Ferri Snc','Ferri','Luca','FRRLCU80A01F257X','1980-01-01 00:00:00','M','Modena','Via Roma','3','41121','Italia','','','','','','02345678901','','','','','','','','','','','','','2026-01-01 00:00:00','MO','')")
        Esegui("INSERT INTO Anagrafica (" & campi & ") VALUES ('','Galli','Marta','GLLMRT85M41F257K','1985-08-01 00:00:00','F','Carpi','Via Po','7','41012','Italia','','','','','','','','','','','','','','','','','','','2026-01-01 00:00:00','MO','')")
        Dim f = Apri()
        Dim scelto = Function(cliente As String)
                         ' The customer picked from the list fills the recipient block; the previews follow it.
                         f.CheckBox51.Checked = True
                         f.ComboBox68.SelectedItem = cliente
                         f.GetType().GetMethod("AggiornaVisulizzazioni2", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, Nothing)
                         Return {f.ComboBox7.Text, f.TextBox58.Text, f.ComboBox8.Text, f.TextBox56.Text, f.TextBox53.Text, f.TextBox52.Text, f.TextBox2.Text}
                     End Function
        Dim ditta = Ui(Function() scelto("Ferri Snc (Ferri Luca)"))
        Assert.Equal({"IT", "ITALIA", "IT", "02345678901", "Luca", "Ferri"}, ditta.Take(6))
        Assert.Contains("Identificativo fiscale ai fini IVA: IT02345678901", ditta(6))
        Dim persona = Ui(Function() scelto("Galli Marta"))
        Assert.Equal({"IT", "ITALIA", "IT", "GLLMRT85M41F257K", "Marta", "Galli"}, persona.Take(6))
        ' The XML (refused here without the module) writes IdPaese, Nome and Cognome from the values of these lines.
        Assert.Contains("Identificativo fiscale ai fini IVA: ITGLLMRT85M41F257K", persona(6))
        Assert.Contains("Nome: Marta", persona(6))
        Assert.Contains("Cognome: Galli", persona(6))
    End Sub

    <Fact>
    Public Sub FatturaPA_DateEOreDelTrasporto()
        Dim f = Apri()
        Dim testi = Ui(Function()
                           ' Pick-up and delivery chosen in their pickers, each written in its box.
                           Mostra(f.DateTimePicker15)
                           f.DateTimePicker15.Value = New Date(2026, 3, 7, 9, 5, 0)
                           f.DateTimePicker16.Value = New Date(2026, 11, 24, 16, 30, 15)
                           Return {f.TextBox143.Text, f.TextBox146.Text}
                       End Function)
        Assert.Equal({"2026-03-07T09:05:00", "2026-11-24T16:30:15"}, testi)
    End Sub

End Class
