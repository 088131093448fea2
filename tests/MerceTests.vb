
''' <summary>Goods and sales, rentals, contracts, agenda and inventory (issues 15 and 17).</summary>
Public Class MerceTest

    Private Const PENNA As String = "8001234567897"
    Private Const QUADERNO As String = "8001234567903"

    ' A user's click on a row of a grid: the current cell moves there, then the form's handler runs.
    Private Shared Sub Clic(f As Form, g As DataGridView, riga As Integer, Optional evento As String = "CellClick")
        g.CurrentCell = g.Rows(riga).Cells(1)
        f.GetType().GetMethod(g.Name & "_" & evento, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
            Invoke(f, {g, New DataGridViewCellEventArgs(1, riga)})
    End Sub

    ' Loads quantita pieces of a product through Prodotti > Carico Prodotti, as a user types them.
    Private Shared Sub Carica(codbar As String, descrizione As String, quantita As Integer)
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem21.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.CaricoMerce
               f.TextBox1.Text = codbar
               If f.TextBox3.Text = "" Then
                   f.TextBox3.Text = descrizione
                   f.TextBox4.Text = "1,50"
                   f.TextBox9.Text = "3,00"
               End If
               f.TextBox13.Text = CStr(quantita)
               f.Button1.PerformClick()
           End Sub)
    End Sub

    ' Local database with the 2.0 stock table (Table19 '2.0'), 10 pens and 20 notebooks loaded.
    Private Shared Sub Magazzino()
        Pronto()
        If CLng(Valore("SELECT count(*) FROM Merce WHERE CODBAR='" & PENNA & "'")) > 0 Then Return
        Esegui("INSERT INTO Table19 (CODICE) VALUES ('2.0')")
        Carica(PENNA, "Penna blu", 10)
        Carica(QUADERNO, "Quaderno A4", 20)
        Messaggi()
    End Sub

    Private Shared Function Scarichi(codbar As String) As Object
        Return Valore("SELECT sum(m.Quantita) FROM Movimenti m JOIN Merce g ON g.ID=m.Merce WHERE g.CODBAR='" & codbar & "' AND m.Tipologia='SCARICO'")
    End Function

    <Fact>
    Public Sub CaricoMerce_NuovoArticolo_PoiAltriPezzi()
        Pronto()
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem21.PerformClick())
        Ui(Sub() My.Forms.CaricoMerce.TextBox1.Text = "8001234567910")
        ' A valid 13-digit code is an EAN-13 barcode that can be printed.
        Assert.Equal("Stampa EAN-13", Ui(Function() My.Forms.CaricoMerce.Button3.Text))
        Ui(Sub()
               Dim f = My.Forms.CaricoMerce
               f.TextBox3.Text = "Righello"
               f.TextBox4.Text = "0,50"
               f.TextBox9.Text = "1,50"
               f.TextBox13.Text = "6"
               f.Button1.PerformClick()
           End Sub)
        Assert.Contains("La merce è stata caricata.", Messaggi())
        Dim id = Valore("SELECT ID FROM Merce WHERE CODBAR='8001234567910'")
        Assert.Equal("Righello", Valore("SELECT Campo1 FROM Merce WHERE ID=" & id))
        Assert.Equal("22", Valore("SELECT IVAConsigliata FROM Materiale WHERE Merce=" & id))
        Ui(Sub()
               Dim f = My.Forms.CaricoMerce
               f.TextBox1.Text = "8001234567910"
               f.TextBox13.Text = "4"
               f.Button1.PerformClick()
           End Sub)
        Assert.Equal(2L, Valore("SELECT count(*) FROM Movimenti WHERE Merce=" & id & " AND Tipologia='CARICO'"))
        Assert.Equal(10.0, Valore("SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & id & " AND Tipologia='CARICO'"))
        Ui(Sub() My.Forms.CaricoMerce.TextBox1.Text = "8001234567910")
        Assert.Equal("10", Ui(Function() My.Forms.CaricoMerce.TextBox14.Text))
    End Sub

    <Fact>
    Public Sub CaricoMerceConFattura_SenzaImmagine_RigaInFattura()
        Pronto()
        Esegui("DELETE FROM Misura")
        Esegui("INSERT INTO Misura (Nome) VALUES ('PZ')")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem27.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.CaricoMerceConFattura
               f.TextBox1.Text = "8001234567927"
               f.TextBox3.Text = "Squadra"
               f.TextBox4.Text = "0,70"
               f.TextBox9.Text = "2,10"
               f.ComboBox8.SelectedItem = "10"
               f.TextBox13.Text = "8"
               f.Button1.PerformClick()
           End Sub)
        Assert.Contains("La merce è stata caricata.", Messaggi())
        Dim id = Valore("SELECT ID FROM Merce WHERE CODBAR='8001234567927'")
        ' The VAT of reference is the one stored for the article.
        Assert.Equal("10", Valore("SELECT IVAConsigliata FROM Materiale WHERE Merce=" & id))
        Assert.Equal(8.0, Valore("SELECT Quantita FROM Movimenti WHERE Merce=" & id & " AND Tipologia='CARICO'"))
        Ui(Sub()
               Dim f = My.Forms.CaricoMerceConFattura
               f.ComboBox6.SelectedItem = "22"
               f.Button7.PerformClick()
           End Sub)
        Assert.Equal({"PZ", "8", "Squadra "}, Ui(Function()
                                                      Dim r = My.Forms.CaricoMerceConFattura.DataGridView1.Rows(0)
                                                      Return {CStr(r.Cells(0).Value), CStr(r.Cells(1).Value), CStr(r.Cells(3).Value)}
                                                  End Function))
    End Sub

    <Fact>
    Public Sub ModMerce_CaricoAllaDataScelta()
        Magazzino()
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem29.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.ModMerce
               f.TextBox1.Text = PENNA
               f.Button4.PerformClick()
           End Sub)
        Assert.Equal("Penna blu", Ui(Function() My.Forms.ModMerce.TextBox3.Text))
        ' A day below 13 must stay the day: 5 March, not 3 May.
        Dim giorno As New Date(Date.Today.Year, 3, 5)
        Ui(Sub()
               Dim f = My.Forms.ModMerce
               f.TextBox9.Text = "3,20"
               f.DateTimePicker1.Value = giorno
               f.TextBox13.Text = "2"
               f.Button1.PerformClick()
           End Sub)
        Assert.Contains("Le modifiche sono state salvate.", Messaggi())
        Assert.Equal("3,20", Valore("SELECT Campo7 FROM Merce WHERE CODBAR='" & PENNA & "'"))
        Assert.Equal(giorno, Valore("SELECT m.Data FROM Movimenti m JOIN Merce g ON g.ID=m.Merce WHERE g.CODBAR='" & PENNA & "' ORDER BY m.ID DESC LIMIT 1"))
    End Sub

    <Fact>
    Public Sub Vendita_ScaricaIlMagazzino()
        Magazzino()
        Dim prima = If(Scarichi(QUADERNO), 0.0)
        Dim statico = CDbl(Valore("SELECT CampoN1 FROM Table20 WHERE CampoA1='" & QUADERNO & "'"))
        Dim dip = CLng(Valore("SELECT count(*) FROM StatDip"))
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem11.PerformClick())
        Ui(Sub() My.Forms.Vendita.TextBox1.Text = QUADERNO)
        Assert.Equal("Quaderno A4", Ui(Function() My.Forms.Vendita.TextBox3.Text))
        Dim giacenza = CDbl(Ui(Function() My.Forms.Vendita.TextBox14.Text))
        ' A quantity of 0 asks first; the default answer No leaves the stock as it is.
        Messaggi()
        Ui(Sub() My.Forms.Vendita.Button1.PerformClick())
        Assert.Contains("Vendita non eseguita.", Messaggi())
        Ui(Sub()
               Dim f = My.Forms.Vendita
               f.TextBox13.Text = "3"
               f.Button1.PerformClick()
           End Sub)
        Assert.Contains("La merce è stata Venduta.", Messaggi())
        Assert.Equal(prima + 3, Scarichi(QUADERNO))
        Assert.Equal(statico - 3, Valore("SELECT CampoN1 FROM Table20 WHERE CampoA1='" & QUADERNO & "'"))
        Assert.Equal(dip + 1, Valore("SELECT count(*) FROM StatDip"))
        Ui(Sub() My.Forms.Vendita.TextBox1.Text = QUADERNO)
        Assert.Equal(CStr(giacenza - 3), Ui(Function() My.Forms.Vendita.TextBox14.Text))
        Assert.Equal(1, Ui(Function() My.Forms.Vendita.DataGridView1.Rows.Count))
    End Sub

    <Fact>
    Public Sub Carrello_AggiungiConfermaEVendi()
        Magazzino()
        Dim statico = CDbl(Valore("SELECT CampoN1 FROM Table20 WHERE CampoA1='" & PENNA & "'"))
        Dim cli = CLng(Valore("SELECT count(*) FROM StatCli"))
        Ui(Sub() My.Forms.Principale.CarrelloToolStripMenuItem.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.Carrello
               Dim riga = f.DataGridView2.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(2).Value) = PENNA).Index
               Clic(f, f.DataGridView2, riga, "CellDoubleClick")
               f.TextBox8.Text = "2"
               f.Button1.PerformClick()
           End Sub)
        Assert.Equal(1L, Valore("SELECT count(*) FROM Carrelli WHERE Concluso=0"))
        Risposte(MsgBoxResult.Yes)
        Ui(Sub() My.Forms.Carrello.Button2.PerformClick())
        Assert.Contains("Carrello Confermato e Venduto.", Messaggi())
        Assert.Equal(0L, Valore("SELECT count(*) FROM Carrelli WHERE Concluso=0"))
        Assert.Equal(statico - 2, Valore("SELECT CampoN1 FROM Table20 WHERE CampoA1='" & PENNA & "'"))
        Assert.Equal(cli + 1, Valore("SELECT count(*) FROM StatCli"))
        ' The list price of the sale is the selling price of the article.
        Assert.Equal(CDbl(Valore("SELECT Campo7 FROM Merce WHERE CODBAR='" & PENNA & "'")), Valore("SELECT PrezzoListino FROM StatCli ORDER BY ID DESC LIMIT 1"))
    End Sub

    <Fact>
    Public Sub Marketing_SiApreConIlVendutoDellaLinea()
        Magazzino()
        Ui(Sub() My.Forms.Principale.StatisticheVenditeToolStripMenuItem.PerformClick())
        Assert.True(Ui(Function() My.Forms.Marketing.RadioButton1.Checked))
        Assert.Equal(Valore("SELECT count(*) FROM Table20"), CLng(Ui(Function() My.Forms.Marketing.DataGridView3.Rows.Count)))
    End Sub

    <Fact>
    Public Sub Noleggio_NoleggiaERestituisci()
        Pronto()
        Esegui("DELETE FROM Noleggio")
        Esegui("DELETE FROM NoleggioProdotti")
        Esegui("DELETE FROM NoleggioPunti")
        Esegui("INSERT INTO NoleggioPunti (Denominazione,Telefono,Indirizzo) VALUES ('Punto Centro','051111','Via Roma 1'),('Punto Mare','0541222','Lungomare 5')")
        Esegui("INSERT INTO NoleggioProdotti (Identificativo,Targa,Modello,NSerie,Colore,Descrizione,Immagine,IDPunto) SELECT 'BICI01','','','','','Bicicletta','',ID FROM NoleggioPunti WHERE Denominazione='Punto Centro'")
        Ui(Sub() My.Forms.Principale.GestioneNoleggioToolStripMenuItem.PerformClick())
        Messaggi()
        Risposte(MsgBoxResult.Yes, MsgBoxResult.Yes)
        Ui(Sub()
               Dim f = My.Forms.Noleggio
               Clic(f, f.DataGridView1, 0)
               Clic(f, f.DataGridView2, 0)
           End Sub)
        ' The card number is required.
        Risposte(MsgBoxResult.Yes)
        Ui(Sub() My.Forms.Noleggio.Button2.PerformClick())
        Assert.Contains("Numero Carta Mancante!", Messaggi())
        Risposte(MsgBoxResult.Yes)
        Ui(Sub()
               Dim f = My.Forms.Noleggio
               f.Button8.PerformClick()
               f.TextBox3.Text = "4111111111111111"
               f.NumericUpDown2.Value = 10
               f.Button2.PerformClick()
           End Sub)
        Assert.Equal(1L, Valore("SELECT count(*) FROM Noleggio WHERE Concluso=0"))
        Risposte(MsgBoxResult.Yes)
        Dim riconsegna = Ui(Function()
                                Dim f = My.Forms.Noleggio
                                Clic(f, f.DataGridView3, 0)
                                f.ComboBox8.SelectedItem = "Punto Mare"
                                Dim punto = f.ComboBox8.Text
                                f.Button4.PerformClick()
                                Return punto
                            End Function)
        Assert.Equal(1L, Valore("SELECT count(*) FROM Noleggio WHERE Concluso=1"))
        ' The list shows the point where the item came back, and nothing fails on the way.
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Assert.Equal(riconsegna, Ui(Function() CStr(My.Forms.Noleggio.DataGridView3.Rows(0).Cells(16).Value)))
    End Sub

    <Fact>
    Public Sub Contratti_TipologiaDiContratto()
        Pronto()
        Ui(Sub() My.Forms.Principale.ContrattiToolStripMenuItem.PerformClick())
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.Contratti
               f.TextBox2.Text = "Noleggio attrezzatura"
               f.Button1.PerformClick()
           End Sub)
        Assert.Contains("Inserire Una Tipologia ed una Descrizione!", Messaggi())
        Ui(Sub()
               Dim f = My.Forms.Contratti
               f.TextBox3.Text = "Contratto tipo"
               f.Button1.PerformClick()
           End Sub)
        Assert.Contains("Tipologia di Contratto Inserita!", Messaggi())
        Assert.Equal("Contratto tipo", Valore("SELECT Descrizione FROM ContrattiTipologia WHERE Nome='Noleggio attrezzatura'"))
    End Sub

    ' ---------------------------------------------------------------- server mode (z forms)

    ' Database.mdb switched to the principale server with its administrator; the server holds one
    ' operator, one customer and the pen loaded with 10 pieces.
    Private Shared Sub ModoServer()
        Pronto()
        AvviaServer()
        If CLng(Server("SELECT count(*) FROM Dipendenti")) = 0 Then Server("INSERT INTO Dipendenti (Cognome,Nome) VALUES ('OPERATORE','UNO')")
        If CLng(Server("SELECT count(*) FROM Anagrafica WHERE Cognome='Neri'")) = 0 Then
            Server("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,CodiceFiscale,DataNascita) VALUES ('','Neri','Ugo','','1980-05-04')")
        End If
        If CLng(Server("SELECT count(*) FROM Merce WHERE CODBAR='" & PENNA & "'")) = 0 Then
            Server("INSERT INTO Merce (CODBAR,CODINT,Campo1,Campo2,Campo7,FornitoreNome,FornitoreID,MultiBC) VALUES ('" & PENNA & "','PEN1','Penna blu','1,50','3,00','Non definito',-1,'Penna blu')")
            Dim id = Server("SELECT ID FROM Merce WHERE CODBAR='" & PENNA & "'")
            Server("INSERT INTO Materiale (Nome,CodInterno,PrezzoV,PrezzoA,CodEsterno,Merce,IVAconsigliata) VALUES ('Penna blu','PEN1','3,00','1,50',''," & id & ",'22')")
            Server("INSERT INTO Movimenti (Merce,Data,Tipologia,Quantita,Magazzino1,Magazzino2) VALUES (" & id & ",CURDATE(),'CARICO',10,1,1)")
        End If
    End Sub

    <Fact>
    Public Sub zVenditaEzCarrello_LeggonoLArticolo()
        ModoServer()
        Dim giacenza = CDbl(Server("SELECT sum(CASE Tipologia WHEN 'CARICO' THEN Quantita WHEN 'SCARICO' THEN -Quantita ELSE 0 END) FROM Movimenti m JOIN Merce g ON g.ID=m.Merce WHERE g.CODBAR='" & PENNA & "'"))
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem11.PerformClick())
        Ui(Sub() My.Forms.zVendita.TextBox1.Text = PENNA)
        Assert.Equal({"Penna blu", "22", CStr(giacenza)}, Ui(Function() {My.Forms.zVendita.TextBox3.Text, My.Forms.zVendita.TextBox19.Text, My.Forms.zVendita.TextBox14.Text}))
        Ui(Sub() My.Forms.Principale.CarrelloToolStripMenuItem.PerformClick())
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Assert.Contains(PENNA, Ui(Function() My.Forms.zCarrello.DataGridView2.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(2).Value)).ToArray()))
    End Sub

    ' Loads quantita pieces of a new product at the selling price prezzo, VAT 22, through Prodotti > Carico Prodotti (zCaricoMerce).
    Private Shared Sub zCarica(codbar As String, codint As String, descrizione As String, prezzo As String, quantita As Integer)
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem21.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.zCaricoMerce
               f.TextBox1.Text = codbar
               f.TextBox2.Text = codint
               f.TextBox3.Text = descrizione
               f.TextBox4.Text = "1,00"
               f.TextBox9.Text = prezzo
               f.ComboBox4.SelectedItem = "22"
               f.TextBox13.Text = CStr(quantita)
               f.Button1.PerformClick()
           End Sub)
    End Sub

    ' In the open zCarrello: the listed product codbar double-clicked, quantita typed, Aggiungi pressed.
    Private Shared Sub zAggiungi(codbar As String, quantita As String)
        Ui(Sub()
               Dim f = My.Forms.zCarrello
               Clic(f, f.DataGridView2, f.DataGridView2.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(2).Value) = codbar).Index, "CellDoubleClick")
               f.TextBox8.Text = quantita
               f.Button1.PerformClick()
           End Sub)
    End Sub

    <Fact>
    Public Sub zCarrello_PrezziConIDecimali_NelCarrelloENelVenduto()
        ModoServer()
        zCarica("8001234568054", "ZAI1", "Zaino", "59,90", 3)
        zCarica("8001234568061", "DIA2", "Diario", "12,45", 6)
        Ui(Sub() My.Forms.Principale.CarrelloToolStripMenuItem.PerformClick())
        Messaggi()
        zAggiungi("8001234568054", "2")
        zAggiungi("8001234568061", "1")
        Assert.Equal({"Prodotto Aggiunto al Carrello!", "Prodotto Aggiunto al Carrello!"}, Messaggi())
        Assert.Equal("ZAI1 2 59.9|DIA2 1 12.45", Server("SELECT group_concat(concat(CodInt,' ',Qtà,' ',PrezzoUn) ORDER BY ID SEPARATOR '|') FROM Carrelli WHERE Concluso=0"))
        Assert.Equal("132,25", Ui(Function() My.Forms.zCarrello.TextBox20.Text))
        Risposte(MsgBoxResult.Yes)
        Ui(Sub() My.Forms.zCarrello.Button2.PerformClick())
        Assert.Contains("Carrello Confermato e Venduto.", Messaggi())
        Assert.Equal("8001234568054 59.9000 2|8001234568061 12.4500 1", Server("SELECT group_concat(concat(CodBar,' ',Prezzo,' ',Qta) ORDER BY ID SEPARATOR '|') FROM StatCli"))
    End Sub

    <Fact>
    Public Sub zCarrello_TabellaDue_ElencaConLIvaEVende()
        ModoServer()
        ' With the stock table (Table19 '2.0') the cart lists the goods from Table20, each with its VAT.
        Server("INSERT INTO Table19 (CODICE) VALUES ('2.0')")
        zCarica("8001234568030", "TEM1", "Temperino", "1,80", 5)
        zCarica("8001234568047", "ATL2", "Atlante", "24,00", 4)
        Ui(Sub() My.Forms.Principale.CarrelloToolStripMenuItem.PerformClick())
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Assert.Equal({"8001234568030 22 5", "8001234568047 22 4"}, Ui(Function() My.Forms.zCarrello.DataGridView2.Rows.Cast(Of DataGridViewRow)().
                                                                          Select(Function(r) r.Cells(2).Value & " " & r.Cells(9).Value & " " & r.Cells(10).Value).OrderBy(Function(x) x).ToArray()))
        ' More than the 4 in stock is refused.
        zAggiungi("8001234568047", "5")
        Assert.Contains("La quantità desiderata supera la quantità in giacenze nel magazzino selezionato!" & vbCrLf & "Modificare per proseguire.", Messaggi())
        zAggiungi("8001234568030", "2")
        zAggiungi("8001234568047", "1")
        Assert.Equal("TEM1 2 1.8 22|ATL2 1 24 22", Server("SELECT group_concat(concat(CodInt,' ',Qtà,' ',PrezzoUn,' ',Iva) ORDER BY ID SEPARATOR '|') FROM Carrelli WHERE Concluso=0"))
        Risposte(MsgBoxResult.Yes)
        Ui(Sub() My.Forms.zCarrello.Button2.PerformClick())
        Assert.Contains("Carrello Confermato e Venduto.", Messaggi())
        Assert.Equal("3|3", Server("SELECT group_concat(CampoN1 ORDER BY CampoA1 SEPARATOR '|') FROM Table20"))
    End Sub

    <Fact>
    Public Sub zCarrello_TabellaDue_OgniRigaConLaGiacenzaDelSuoProdotto()
        ModoServer()
        Server("INSERT INTO Table19 (CODICE) VALUES ('2.0')")
        ' The warehouse's first stock row (Table20) is the rubber's, with the least stock.
        Const GOMMA = "8001234568122", MATITA = "8001234568139", ASTUCCIO = "8001234568146"
        zCarica(GOMMA, "GOM1", "Gomma", "0,80", 3)
        zCarica(MATITA, "MAT2", "Matita", "0,50", 12)
        zCarica(ASTUCCIO, "AST3", "Astuccio", "6,00", 6)
        Ui(Sub() My.Forms.Principale.CarrelloToolStripMenuItem.PerformClick())
        zAggiungi(GOMMA, "1")
        zAggiungi(MATITA, "10")
        zAggiungi(ASTUCCIO, "5")
        ' Each line shows its own good's stock, and the sale within it goes through.
        Assert.Equal({"3", "12", "6"}, Ui(Function() My.Forms.zCarrello.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(8).Value)).ToArray()))
        Messaggi()
        Risposte(MsgBoxResult.Yes)
        Ui(Sub() My.Forms.zCarrello.Button2.PerformClick())
        Assert.Contains("Carrello Confermato e Venduto.", Messaggi())
        Assert.Equal("2|2|1", Server("SELECT group_concat(CampoN1 ORDER BY ID SEPARATOR '|') FROM Table20"))
        ' Two lines of the one case left go beyond its stock (not beyond the first good's 2).
        zAggiungi(ASTUCCIO, "1")
        zAggiungi(ASTUCCIO, "1")
        Messaggi()
        Ui(Sub() My.Forms.zCarrello.Button2.PerformClick())
        Assert.Equal({"Le giacenze presenti non coprono più le quantità del carrello." & vbCrLf & "Vi sono prodotti presenti in più righe la cui somma supera la giacenza." & vbCrLf & "Modificare per procedere."}, Messaggi())
        Assert.Equal(2L, CLng(Server("SELECT count(*) FROM Carrelli WHERE Concluso=0")))
    End Sub

    <Fact>
    Public Sub zCaricoMerceConFattura_DueRighe_PrezzoEIvaInFattura()
        ' A new server without ModoServer's pen: its hand-written Materiale row has the empty external
        ' code that the program never stores, and the form's code list would pick it up.
        Pronto()
        AvviaServer()
        ' The invoice lines take their unit from Dati Fatture/DDT > Misure.
        Ui(Sub() My.Forms.Principale.MisureToolStripMenuItem1.PerformClick())
        Ui(Sub()
               My.Forms.zGestMisura.TextBox2.Text = "PZ"
               My.Forms.zGestMisura.Button3.PerformClick()
           End Sub)
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem27.PerformClick())
        For Each p In {({"8001234568078", "Calcolatrice", "25,50", "3"}), ({"8001234568085", "Cucitrice", "7,25", "2"})}
            ' No goods type: the form asks whether to load all the same.
            Risposte(MsgBoxResult.Yes)
            Ui(Sub()
                   Dim f = My.Forms.zCaricoMerceConFattura
                   f.TextBox1.Text = p(0)
                   f.TextBox3.Text = p(1)
                   f.TextBox4.Text = p(2)
                   f.TextBox9.Text = "40,00"
                   f.ComboBox8.SelectedItem = "22"
                   f.TextBox13.Text = p(3)
                   f.Button1.PerformClick()
                   f.ComboBox6.SelectedItem = "22"
                   f.Button7.PerformClick()
               End Sub)
        Next
        Messaggi()
        ' Without the supplier the invoice is not registered.
        Ui(Sub() My.Forms.zCaricoMerceConFattura.Button8.PerformClick())
        Assert.Contains("Dati insufficienti per registrare la Fattura!!!", Messaggi())
        Assert.Equal(0L, CLng(Server("SELECT count(*) FROM ContenutoFatturaR")))
        Ui(Sub()
               Dim f = My.Forms.zCaricoMerceConFattura
               f.TextBox20.Text = "Cartoleria Srl"
               f.Button8.PerformClick()
           End Sub)
        Assert.Contains("Fattura Registrata", Messaggi())
        Assert.Equal("3 25.50 0.2200 25.5000|2 7.25 0.2200 7.2500", Server("SELECT group_concat(concat(Quantità,' ',PrezzoUni,' ',AliquotaIVA,' ',Prez3) ORDER BY ID SEPARATOR '|') FROM ContenutoFatturaR"))
        ' The received invoice as Modifica Fattura Ricevuta shows it.
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem17.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.zModFatturaR
               f.ComboBox1.SelectedItem = f.ComboBox1.Items.Cast(Of Object)().First(Function(x) CStr(x) = CStr(Server("SELECT Anno FROM FattureR")))
               f.ComboBox9.SelectedItem = f.ComboBox9.Items.Cast(Of Object)().First(Function(x) CInt(x) = CInt(Server("SELECT Mese FROM FattureR")))
           End Sub)
        Assert.Equal({"3 25,50 22", "2 7,25 22"}, Ui(Function() My.Forms.zModFatturaR.DataGridView1.Rows.Cast(Of DataGridViewRow)().
                                                         Select(Function(r) r.Cells(1).Value & " " & r.Cells(4).Value & " " & r.Cells(6).Value).ToArray()))
    End Sub

    <Fact>
    Public Sub zContratti_TipologiaEContratto()
        ModoServer()
        Server("DELETE FROM Contratti WHERE Oggetto='Assistenza cassa'")
        Server("DELETE FROM ContrattiTipologia WHERE Nome='Assistenza annuale'")
        Ui(Sub() My.Forms.Principale.ContrattiToolStripMenuItem.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.zContratti
               f.DateTimePicker1.Value = New Date(Date.Today.Year, 12, 15)
               f.TextBox2.Text = "Assistenza annuale"
               f.TextBox3.Text = "Contratto di assistenza"
               f.Button1.PerformClick()
           End Sub)
        Assert.Equal(New Date(Date.Today.Year, 12, 15), Server("SELECT DataCreazione FROM ContrattiTipologia WHERE Nome='Assistenza annuale'"))
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.zContratti
               f.ComboBox3.SelectedItem = "Assistenza annuale"
               f.TextBox34.Text = "Assistenza cassa"
               f.TextBox35.Text = "120,00"
               f.DateTimePicker3.Value = New Date(Date.Today.Year, 4, 2)
               f.Button11.PerformClick()
           End Sub)
        Assert.Contains("Contratto Inserito!", Messaggi())
        Assert.Equal(New Date(Date.Today.Year, 4, 2), Server("SELECT DataStipula FROM Contratti WHERE Oggetto='Assistenza cassa'"))
        Assert.Equal(120.0, CDbl(Server("SELECT Cifra FROM Contratti WHERE Oggetto='Assistenza cassa'")))
        Assert.Contains("Assistenza cassa", Ui(Function() My.Forms.zContratti.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(3).Value)).ToArray()))
    End Sub

    <Fact>
    Public Sub zScadenzarioEzInventario_SiApronoConIDati()
        ModoServer()
        Server("DELETE FROM Scadenzario WHERE Campo1='Prova agenda'")
        Server("INSERT INTO Scadenzario (Data,Orario,Campo1,Nota1,Datainserimento,Fatto) VALUES (CURDATE(),5,'Prova agenda','Consegna',CURDATE(),'N')")
        Ui(Sub() My.Forms.Principale.ScadenzarioToolStripMenuItem.PerformClick())
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Assert.Equal(72, Ui(Function() My.Forms.zScadenzario.DataGridView1.Rows.Count))
        Ui(Sub() My.Forms.Principale.InventarioMagazzinoToolStripMenuItem.PerformClick())
        Ui(Sub() My.Forms.zInventarioMagazzini.Button1.PerformClick())
        Dim giacenza = CDbl(Server("SELECT sum(CASE Tipologia WHEN 'CARICO' THEN Quantita WHEN 'SCARICO' THEN -Quantita ELSE 0 END) FROM Movimenti m JOIN Merce g ON g.ID=m.Merce WHERE g.CODBAR='" & PENNA & "'"))
        Assert.Equal(CStr(giacenza), Ui(Function() CStr(My.Forms.zInventarioMagazzini.DataGridView1.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(2).Value) = PENNA).Cells(1).Value)))
    End Sub

End Class
