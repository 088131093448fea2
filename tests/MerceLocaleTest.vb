''' <summary>Goods with invoice, cart, marketing, rentals, master cards and customers in local mode.</summary>
Public Class MerceLocaleTest

    ' A user's click on a row of a grid: the current cell moves there, then the form's handler runs.
    Private Shared Sub Clic(f As Form, g As DataGridView, riga As Integer, Optional evento As String = "CellClick")
        ' The current cell is moved before the handler runs, so handler code reading CurrentCell
        ' sees the clicked row. Column 1 is used for both the cell and the event args.
        g.CurrentCell = g.Rows(riga).Cells(1)
        ' The handler is found by the designer's naming, grid name plus underscore plus event, as
        ' a non-public instance method. The grid is passed as sender. If no such method exists,
        ' GetMethod returns Nothing and the Invoke call throws.
        f.GetType().GetMethod(g.Name & "_" & evento, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
            Invoke(f, {g, New DataGridViewCellEventArgs(1, riga)})
    End Sub

    ' Loads quantita pieces of a new product through Prodotti > Carico Prodotti.
    Private Shared Sub Carica(codbar As String, descrizione As String, quantita As Integer)
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem21.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.CaricoMerce
               f.TextBox1.Text = codbar
               f.TextBox3.Text = descrizione
               ' TextBox4 is the purchase price and TextBox9 the sale price, both written with a
               ' comma decimal separator. The Marketing test counts 6 at 2,50 as 15, and the cart
               ' test stores 4,50 from TextBox9 as the unit price.
               f.TextBox4.Text = "1,50"
               f.TextBox9.Text = "3,00"
               f.TextBox13.Text = CStr(quantita)
               f.Button1.PerformClick()
           End Sub)
    End Sub

    ' The stock of a product as Carico Prodotti shows it.
    Private Shared Function Giacenza(codbar As String) As String
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem21.PerformClick())
        Return Ui(Function()
                      ' Typing the barcode runs the form's lookup, which fills TextBox14 with the
                      ' stock. It is read in the same Ui call, right after.
                      My.Forms.CaricoMerce.TextBox1.Text = codbar
                      Return My.Forms.CaricoMerce.TextBox14.Text
                  End Function)
    End Function

    ' Closes the named forms if open, so that the next opening reads the rows as they are.
    Private Shared Sub Chiudi(ParamArray nomi As String())
        Ui(Sub()
               ' ToList copies the matching forms first, because closing one removes it from
               ' OpenForms while the list is being walked.
               For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) nomi.Contains(x.Name)).ToList()
                   f.Close()
               Next
           End Sub)
    End Sub

    ' Units entered through Dati Fatture/DDT > Misure (GestMisura).
    Private Shared Sub Misure(ParamArray nomi As String())
        Ui(Sub() My.Forms.Principale.MisureToolStripMenuItem1.PerformClick())
        For Each n In nomi
            Ui(Sub()
                   My.Forms.GestMisura.TextBox2.Text = n
                   ' Each unit is typed into TextBox2 and saved by Button3, one after another.
                   My.Forms.GestMisura.Button3.PerformClick()
               End Sub)
        Next
    End Sub

    ' Loads 3 pieces of a new product in the open CaricoMerceConFattura; riga adds its invoice line with VAT 22.
    Private Shared Sub CaricaInFattura(codbar As String, descrizione As String, riga As Boolean)
        Ui(Sub()
               Dim f = My.Forms.CaricoMerceConFattura
               f.TextBox1.Text = codbar
               f.TextBox3.Text = descrizione
               f.TextBox4.Text = "1,00"
               f.TextBox9.Text = "2,00"
               f.TextBox13.Text = "3"
               f.Button1.PerformClick()
               If riga Then
                   ' The VAT must be chosen before Button7 adds the invoice line.
                   f.ComboBox6.SelectedItem = "22"
                   f.Button7.PerformClick()
               End If
           End Sub)
    End Sub

    <Fact>
    Public Sub CaricoMerceConFattura_SenzaMisure_PoiDueProdottiInFattura()
        Pronto()
        ' With Misura empty, the first load runs with no unit to offer.
        Esegui("DELETE FROM Misura")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem27.PerformClick())
        ' The messages so far are read off and dropped. Later checks then see only what the steps
        ' after this produce.
        Messaggi()
        ' This product is loaded but gets no invoice line; the load must still go through without
        ' units.
        CaricaInFattura("8001234567934", "Compasso", False)
        Assert.Contains("La merce è stata caricata.", Messaggi())
        Misure("PZ", "KG")
        ' The form is closed and reopened so that it reads the units just entered.
        Ui(Sub() My.Forms.CaricoMerceConFattura.Close())
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem27.PerformClick())
        CaricaInFattura("8001234567941", "Goniometro", True)
        CaricaInFattura("8001234567958", "Gomma", True)
        Ui(Sub()
               Dim f = My.Forms.CaricoMerceConFattura
               f.TextBox20.Text = "Cartoleria Srl"
               ' Button8 registers the received invoice with the supplier name typed into
               ' TextBox20.
               f.Button8.PerformClick()
           End Sub)
        Assert.Contains("Fattura Registrata", Messaggi())
        ' Both lines of the newest received invoice carry PZ, the first unit entered. Trim removes
        ' the padding around Descrizione.
        Assert.Equal("PZ Goniometro|PZ Gomma", Valore("SELECT group_concat(Un || ' ' || trim(Descrizione), '|') FROM (SELECT * FROM ContenutoFatturaR WHERE Fattura=(SELECT max(ID) FROM FattureR) ORDER BY ID)"))
    End Sub

    <Fact>
    Public Sub Carrello_VenditaScaricaIlMagazzinoEVaAllOperatore()
        Pronto()
        ' The cart reads its goods from the 2.0 stock table; the row goes again after, if added here.
        Dim due = CLng(Valore("SELECT count(*) FROM Table19 WHERE CODICE='2.0'")) = 0
        If due Then Esegui("INSERT INTO Table19 (CODICE) VALUES ('2.0')")
        Try
            ' The sale is kept in its own method, so the Finally block runs whatever fails inside
            ' it.
            CarrelloVendi()
        Finally
            Chiudi("Carrello")
            If due Then Esegui("DELETE FROM Table19 WHERE CODICE='2.0'")
        End Try
    End Sub

    Private Shared Sub CarrelloVendi()
        Const SQUADRA As String = "8001234567965"
        Carica(SQUADRA, "Squadra 30 cm", 10)
        ' StatDip is counted before the sale, so the check afterwards can expect exactly one more
        ' row.
        Dim dip = CLng(Valore("SELECT count(*) FROM StatDip"))
        Ui(Sub() My.Forms.Principale.CarrelloToolStripMenuItem.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.Carrello
               ' Column 2 of the goods grid holds the barcode; a double click picks the row for
               ' the cart.
               Dim riga = f.DataGridView2.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(2).Value) = SQUADRA).Index
               Clic(f, f.DataGridView2, riga, "CellDoubleClick")
               f.TextBox8.Text = "2"
               f.Button1.PerformClick()
           End Sub)
        ' The queued Yes answers the confirmation that Button2 asks.
        Risposte(MsgBoxResult.Yes)
        Ui(Sub() My.Forms.Carrello.Button2.PerformClick())
        Assert.Contains("Carrello Confermato e Venduto.", Messaggi())
        ' 10 pieces loaded minus 2 sold leaves 8 in stock.
        Assert.Equal("8", Giacenza(SQUADRA))
        ' The sale goes to the operator too, on today's date.
        Assert.Equal(dip + 1, Valore("SELECT count(*) FROM StatDip"))
        ' Qta is stored as a real, so it reads back as 2.0. Data is today at midnight.
        Assert.Equal(Date.Today.ToString("yyyy-MM-dd") & " 00:00:00|2.0", Valore("SELECT Data || '|' || Qta FROM StatDip WHERE CodBar='" & SQUADRA & "'"))
    End Sub

    <Fact>
    Public Sub Carrello_NuovaInstallazione_DueProdottiVenduti()
        ' A new install: no Table19 '2.0' row, so the cart lists the goods themselves (column 0 their ID).
        NuoviDatabase()
        Pronto()
        ' Each array holds the barcode, internal code, description, sale price and quantity, in
        ' that order.
        For Each p In {({"8001234568016", "FOR1", "Forbici", "4,50", "5"}), ({"8001234568023", "COL2", "Colla stick", "2,20", "8"})}
            Ui(Sub() My.Forms.Principale.ToolStripMenuItem21.PerformClick())
            Ui(Sub()
                   Dim f = My.Forms.CaricoMerce
                   f.TextBox1.Text = p(0)
                   f.TextBox2.Text = p(1)
                   f.TextBox3.Text = p(2)
                   f.TextBox4.Text = "1,00"
                   f.TextBox9.Text = p(3)
                   f.TextBox13.Text = p(4)
                   f.Button1.PerformClick()
               End Sub)
        Next
        Ui(Sub() My.Forms.Principale.CarrelloToolStripMenuItem.PerformClick())
        Messaggi()
        Dim aggiungi = Sub(codbar As String, quantita As String)
                           Ui(Sub()
                                  Dim f = My.Forms.Carrello
                                  Clic(f, f.DataGridView2, f.DataGridView2.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(2).Value) = codbar).Index, "CellDoubleClick")
                                  f.TextBox8.Text = quantita
                                  f.Button1.PerformClick()
                              End Sub)
                       End Sub
        ' More than the 5 in stock is refused.
        aggiungi("8001234568016", "6")
        Assert.Contains("La quantità desiderata supera la quantità in giacenze nel magazzino selezionato!" & vbCrLf & "Modificare per proseguire.", Messaggi())
        Assert.Equal(0L, Valore("SELECT count(*) FROM Carrelli"))
        aggiungi("8001234568016", "2")
        aggiungi("8001234568023", "3")
        ' Equality with exactly these two messages shows that nothing else was raised while the
        ' two lines were added.
        Assert.Equal({"Prodotto Aggiunto al Carrello!", "Prodotto Aggiunto al Carrello!"}, Messaggi())
        Assert.Equal("FOR1|2.0|4.5|Forbici (Non definito)|COL2|3.0|2.2|Colla stick (Non definito)",
                     Valore("SELECT group_concat(CodInt || '|' || Qtà || '|' || PrezzoUn || '|' || Descrizione, '|') FROM (SELECT * FROM Carrelli WHERE Concluso=0 ORDER BY ID)"))
        ' The total is 2 × 4,50 + 3 × 2,20 = 9 + 6,6 = 15,6, shown with a comma.
        Assert.Equal("15,6", Ui(Function() My.Forms.Carrello.TextBox20.Text))
        Risposte(MsgBoxResult.Yes)
        Ui(Sub() My.Forms.Carrello.Button2.PerformClick())
        Assert.Contains("Carrello Confermato e Venduto.", Messaggi())
        ' After the sale, the stock is 5 − 2 = 3 and 8 − 3 = 5.
        Assert.Equal({"3", "5"}, {Giacenza("8001234568016"), Giacenza("8001234568023")})
        ' StatCli gets one row per cart line, with the sale price and quantity in the order the
        ' lines were added.
        Assert.Equal("8001234568016|4.5|2.0|8001234568023|2.2|3.0", Valore("SELECT group_concat(CodBar || '|' || Prezzo || '|' || Qta, '|') FROM (SELECT * FROM StatCli ORDER BY ID)"))
        Chiudi("Carrello", "CaricoMerce")
    End Sub

    <Fact>
    Public Sub Carrello_TabellaDue_OgniRigaConLaGiacenzaDelSuoProdotto()
        ' New databases: the warehouse's first stock row (Table20) is the first good loaded here.
        NuoviDatabase()
        Pronto()
        ' With the 2.0 row present, the cart takes each product's stock from Table20.
        Esegui("INSERT INTO Table19 (CODICE) VALUES ('2.0')")
        Try
            Const GOMMA = "8001234568092", MATITA = "8001234568108", ASTUCCIO = "8001234568115"
            Carica(GOMMA, "Gomma", 3)
            Carica(MATITA, "Matita", 12)
            Carica(ASTUCCIO, "Astuccio", 6)
            Ui(Sub() My.Forms.Principale.CarrelloToolStripMenuItem.PerformClick())
            Dim aggiungi = Sub(codbar As String, quantita As String)
                               Ui(Sub()
                                      Dim f = My.Forms.Carrello
                                      Clic(f, f.DataGridView2, f.DataGridView2.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(2).Value) = codbar).Index, "CellDoubleClick")
                                      f.TextBox8.Text = quantita
                                      f.Button1.PerformClick()
                                  End Sub)
                           End Sub
            aggiungi(GOMMA, "1")
            aggiungi(MATITA, "10")
            aggiungi(ASTUCCIO, "5")
            ' Each line shows its own good's stock, and the sale within it goes through.
            Assert.Equal({"3", "12", "6"}, Ui(Function() My.Forms.Carrello.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(8).Value)).ToArray()))
            Messaggi()
            Risposte(MsgBoxResult.Yes)
            Ui(Sub() My.Forms.Carrello.Button2.PerformClick())
            Assert.Contains("Carrello Confermato e Venduto.", Messaggi())
            ' Table20 rows follow load order, so after the sale they hold 3 − 1 = 2, 12 − 10 = 2
            ' and 6 − 5 = 1.
            Assert.Equal("2.0|2.0|1.0", Valore("SELECT group_concat(CampoN1, '|') FROM (SELECT CampoN1 FROM Table20 ORDER BY ID)"))
            ' Two lines of the one case left go beyond its stock (not beyond the first good's 2).
            aggiungi(ASTUCCIO, "1")
            ' Two lines of 1 each add up to 2 against the 1 piece left. Each line alone fits, so
            ' only the check that sums the lines refuses the sale.
            aggiungi(ASTUCCIO, "1")
            Messaggi()
            Ui(Sub() My.Forms.Carrello.Button2.PerformClick())
            Assert.Equal({"Le giacenze presenti non coprono più le quantità del carrello." & vbCrLf & "Vi sono prodotti presenti in più righe la cui somma supera la giacenza." & vbCrLf & "Modificare per procedere."}, Messaggi())
            ' Both refused lines stay in Carrelli with Concluso=0.
            Assert.Equal(2L, Valore("SELECT count(*) FROM Carrelli WHERE Concluso=0"))
        Finally
            Chiudi("Carrello", "CaricoMerce")
            ' Lines left unconcluded are removed so the next cart starts empty.
            Esegui("DELETE FROM Carrelli WHERE Concluso=0")
            Esegui("DELETE FROM Table19 WHERE CODICE='2.0'")
        End Try
    End Sub

    <Fact>
    Public Sub Marketing_Calcola_MerceSenzaEConFornitore()
        Pronto()
        ' Customers that the program enters have a birth date and a sex; other tests' rows may not.
        Esegui("UPDATE Anagrafica SET DataNascita=coalesce(DataNascita,'1980-01-01 00:00:00'), Sesso=coalesce(Sesso,'')")
        ' With no suppliers, every product loaded here has none.
        Esegui("DELETE FROM Fornitori")
        Carica("8001234567972", "Evidenziatore", 4)
        Ui(Sub() My.Forms.Principale.StatisticheVenditeToolStripMenuItem.PerformClick())
        ' Goods without a supplier stay out of the supplier totals.
        Ui(Sub() My.Forms.Marketing.Button4.PerformClick())
        ' TextBox12 holds the supplier total, and DataGridView6 has no rows at all.
        Assert.Equal({"0", "0"}, Ui(Function() {My.Forms.Marketing.TextBox12.Text, CStr(My.Forms.Marketing.DataGridView6.Rows.Count)}))
        ' A supplier's goods (no form enters suppliers) are counted in its row at purchase price.
        Esegui("INSERT INTO Fornitori (RagioneSociale,Cognome,Nome) VALUES ('Cartiera Srl','','')")
        ' CaricoMerce is closed so that, on reopening, its supplier list includes the row just
        ' inserted.
        Ui(Sub() My.Forms.CaricoMerce.Close())
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem21.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.CaricoMerce
               f.TextBox1.Text = "8001234567989"
               f.TextBox3.Text = "Risma A4"
               f.TextBox4.Text = "2,50"
               f.TextBox9.Text = "4,00"
               f.ComboBox2.SelectedItem = "Cartiera Srl"
               f.TextBox13.Text = "6"
               f.Button1.PerformClick()
           End Sub)
        Ui(Sub() My.Forms.Marketing.Button4.PerformClick())
        ' 6 pieces at the 2,50 purchase price come to 15, in the supplier's row and in the total.
        Assert.Equal({"Cartiera Srl", "6", "15"}, Ui(Function()
                                                          Dim r = My.Forms.Marketing.DataGridView6.Rows(0)
                                                          Return {CStr(r.Cells(1).Value), CStr(r.Cells(2).Value), CStr(r.Cells(3).Value)}
                                                      End Function))
        Assert.Equal("15", Ui(Function() My.Forms.Marketing.TextBox12.Text))
        Esegui("DELETE FROM Fornitori")
    End Sub

    <Fact>
    Public Sub Noleggio_ConcludiRiportaIlProdottoNoleggiato()
        Pronto()
        Chiudi("Noleggio", "NoleggioProdotti")
        Esegui("DELETE FROM Noleggio")
        Esegui("DELETE FROM NoleggioProdotti")
        Esegui("DELETE FROM NoleggioPunti")
        ' Clearing the sqlite_sequence entry restarts the AUTOINCREMENT, so the two products get
        ' IDs 1 and 2. These are distinct from the points' 3 and 4, which shows any mix-up of
        ' product and point IDs.
        Esegui("DELETE FROM sqlite_sequence WHERE name='NoleggioProdotti'")
        ' Rental points have no form of their own; their IDs (3, 4) are not the products' (1, 2).
        Esegui("INSERT INTO NoleggioPunti (ID,Denominazione,Telefono,Indirizzo) VALUES (3,'Punto Centro','051111','Via Roma 1'),(4,'Punto Mare','0541222','Lungomare 5')")
        Ui(Sub() My.Forms.Principale.ProdottiPerNoleggioToolStripMenuItem.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.NoleggioProdotti
               f.TextBox2.Text = "BIKE01"
               f.TextBox3.Text = "Bicicletta"
               ' The first product is saved with no point chosen, and the second at Punto Mare.
               f.Button1.PerformClick()
               f.TextBox2.Text = "KAYAK7"
               f.TextBox3.Text = "Kayak"
               f.ComboBox1.SelectedItem = "Punto Mare"
               f.Button1.PerformClick()
           End Sub)
        ' Returns the point's name, or the raw IDPunto when no point has that ID, as with 0.
        Dim punto = Function(id As String) Valore("SELECT coalesce(n.Denominazione, p.IDPunto) FROM NoleggioProdotti p LEFT JOIN NoleggioPunti n ON n.ID=p.IDPunto WHERE p.Identificativo='" & id & "'")
        Ui(Sub() My.Forms.Principale.GestioneNoleggioToolStripMenuItem.PerformClick())
        ' Three Yes answers are queued for the confirmations of starting the rental.
        Risposte(MsgBoxResult.Yes, MsgBoxResult.Yes, MsgBoxResult.Yes)
        Ui(Sub()
               Dim f = My.Forms.Noleggio
               ' Row 0 is the customer. The bike is then picked by its code in column 1.
               Clic(f, f.DataGridView1, 0)
               Clic(f, f.DataGridView2, f.DataGridView2.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(1).Value) = "BIKE01").Index)
               f.Button8.PerformClick()
               f.TextBox3.Text = "4111111111111111"
               f.NumericUpDown2.Value = 10
               f.Button2.PerformClick()
           End Sub)
        ' While it is rented out, the bike's IDPunto is 0, which comes back as a Long.
        Assert.Equal(0L, punto("BIKE01"))
        Risposte(MsgBoxResult.Yes)
        Ui(Sub()
               Dim f = My.Forms.Noleggio
               Clic(f, f.DataGridView3, 0)
               ' The bike is returned at Punto Mare, chosen in ComboBox8 before Button4 concludes
               ' the rental.
               f.ComboBox8.SelectedItem = "Punto Mare"
               f.Button4.PerformClick()
           End Sub)
        Assert.Equal(1L, Valore("SELECT count(*) FROM Noleggio WHERE Concluso=1"))
        ' After the return, both products stand at Punto Mare, and the kayak's point is unchanged.
        Assert.Equal({"Punto Mare", "Punto Mare"}, {punto("BIKE01"), punto("KAYAK7")})
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Chiudi("Noleggio", "NoleggioProdotti")
    End Sub

    ' A customer as the other tests enter one (the program's InsCliente is an empty window); returns its ID.
    Private Shared Function Cliente(cognome As String, nome As String, Optional tel2 As String = "") As Integer
        ' Every column gets a value, with empty strings rather than nulls. Names are put straight
        ' into the SQL text, so callers double any apostrophe, as with D''Angelo.
        Esegui("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,CodiceFiscale,DataNascita,Sesso,ResCitta,ResVia,ResN,ResCap,ResStato,DomCitta,DomVia,DomN,DomCap,DomStato,Piva,Mail1,Mail2,Tel1,Tel2,Fax1,Fax2,Cell1,Cell2,Nota1,Nota2,Nota3,Nota4,Data,ResProvincia,DomProvincia) " &
               "VALUES ('','" & cognome & "','" & nome & "','','1985-06-20 00:00:00','','','','','','','','','','','','','','','','" & tel2 & "','','','','','','','','','2026-01-10 00:00:00','','')")
        ' MAX(ID) is taken as the new row's ID.
        Return CInt(Valore("SELECT MAX(ID) FROM Anagrafica"))
    End Function

    <Fact>
    Public Sub TessereMaster_CercaUnaTesseraDellaSchedaCliente()
        ' New databases: the customer lists are not those other tests left open.
        NuoviDatabase()
        Pronto()
        Dim idc = Cliente("Galli", "Marta")
        ' The card made by the customer card form (SchedaCliente's save).
        Ui(Sub() My.Forms.Principale.ClientiToolStripMenuItem1.PerformClick())
        Ui(Sub()
               Dim a = My.Forms.AnagraficaClienti
               a.Button4.PerformClick()
               a.DataGridView1.CurrentCell = a.DataGridView1.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(2).Value) = "Galli").Cells(2)
               ' Button4 lists the customers, the row is chosen by the surname in column 2, and
               ' Button5 opens its card.
               a.Button5.PerformClick()
           End Sub)
        Ui(Sub()
               ' Saving the card is what makes the fidelity card row read below.
               My.Forms.SchedaCliente.Button2.PerformClick()
               My.Forms.SchedaCliente.Close()
           End Sub)
        ' IDCliente is compared as text, in quotes.
        Dim codice = CStr(Valore("SELECT Codice FROM TessereFidelity WHERE IDCliente='" & idc & "'"))
        Assert.NotNull(codice)
        Messaggi()
        Ui(Sub() My.Forms.Principale.TessereMasterToolStripMenuItem.PerformClick())
        Ui(Sub() My.Forms.TessereMaster.Button4.PerformClick())
        ' The expected count is the cards whose IDCliente, cast to an integer, matches a customer.
        Assert.Equal(CStr(Valore("SELECT count(*) FROM TessereFidelity t JOIN Anagrafica a ON a.ID=CAST(t.IDCliente AS INTEGER)")) & " elementi trovati.", Messaggi().Last())
        ' Column 1 holds the card code and column 4 its type.
        Assert.Equal("Normale", Ui(Function() CStr(My.Forms.TessereMaster.DataGridView1.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(1).Value) = codice).Cells(4).Value)))
        Esegui("DELETE FROM TessereFidelity WHERE IDCliente='" & idc & "'")
    End Sub

    <Fact>
    Public Sub AnagraficaClienti_InsolutiDelSaloneETelefonoDellaScheda()
        ' New databases: the customer lists are not those other tests left open.
        NuoviDatabase()
        Pronto()
        Dim idc = Cliente("Ferri", "Sara")
        Dim pagato = Cliente("Moro", "Ivo")
        ' The salon's day sheet (SchedaLavoro) stores what is left unpaid as a negative amount.
        Esegui("INSERT INTO Servito (IDCliente,Pagato,Insoluto,ModPagamento,Data,Checkx) VALUES (" & idc & ",20,-8,'Contanti','2026-01-10 00:00:00','NO'),(" & pagato & ",28,0,'Contanti','2026-01-10 00:00:00','NO')")
        Ui(Sub() My.Forms.Principale.ClientiToolStripMenuItem1.PerformClick())
        ' Button6 lists only customers with something unpaid.
        Ui(Sub() My.Forms.AnagraficaClienti.Button6.PerformClick())
        Dim cognomi = Function() Ui(Function() My.Forms.AnagraficaClienti.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(2).Value)).ToArray())
        Assert.Contains("Ferri", cognomi())
        Assert.DoesNotContain("Moro", cognomi())
        ' The phone saved on the customer card is the one the phone search finds.
        Ui(Sub()
               Dim a = My.Forms.AnagraficaClienti
               a.RadioButton2.Checked = True
               a.TextBox1.Text = "Ferri"
               a.Button4.PerformClick()
               ' Row 0 is the only customer with that surname in these fresh databases.
               a.DataGridView1.CurrentCell = a.DataGridView1.Rows(0).Cells(2)
               a.Button5.PerformClick()
           End Sub)
        Ui(Sub()
               My.Forms.SchedaCliente.TextBox5.Text = "0519876543"
               My.Forms.SchedaCliente.Button2.PerformClick()
               My.Forms.SchedaCliente.Close()
           End Sub)
        Ui(Sub()
               Dim a = My.Forms.AnagraficaClienti
               a.RadioButton4.Checked = True
               ' Only the tail of the saved number is typed in, so the search has to match part of
               ' the phone.
               a.TextBox1.Text = "9876543"
               a.Button4.PerformClick()
           End Sub)
        Assert.Equal({"Ferri"}, cognomi())
        ' Column 5 shows the phone saved on the card.
        Assert.Equal("0519876543", Ui(Function() CStr(My.Forms.AnagraficaClienti.DataGridView1.Rows(0).Cells(5).Value)))
        Esegui("DELETE FROM TessereFidelity WHERE IDCliente='" & idc & "'")
    End Sub

    <Fact>
    Public Sub SchedaCliente_ApostrofiNelleNoteENelCognome()
        NuoviDatabase()
        Pronto()
        ' The apostrophe is doubled for the SQL text and stored once.
        Dim idc = Cliente("D''Angelo", "Rita")
        ' NomeCli holds the name with a single apostrophe, as the log is expected to show it.
        Esegui("INSERT INTO StatCli (IDCliente,CodBar,Descrizione,Prezzo,Data,Ora,Qta,CH,PAG,IDMerce,NomeCli,IDDipendente,NomeDip,PrezzoListino,MultiBC) VALUES " &
               "(" & idc & ",'800','Shampoo',8,'" & Date.Today.ToString("yyyy-MM-dd") & " 00:00:00','1899-12-30 10:00:00',1,'S','Contanti',1,'D''Angelo Rita',1,'OP',8,'')")
        ' A package of two services S1 and one product P1, whose product is used up and services not.
        Esegui("INSERT INTO Pacchetti (Codice,Descrizione,Tipo,Durata,IDServizio1,NumeroS1,IDServizio2,NumeroS2,IDServizio3,NumeroS3,IDServizio4,NumeroS4,IDServizio5,NumeroS5," &
               "IDProdotto1,NumeroP1,IDProdotto2,NumeroP2,IDProdotto3,NumeroP3,IDProdotto4,NumeroP4,IDProdotto5,NumeroP5,Modo,Prezzo,Sconto) VALUES " &
               "('PK1','Piega e balsamo','QUANTITA',12,'S1',2,'',0,'',0,'',0,'',0,'P1',1,'',0,'',0,'',0,'',0,'',50,0)")
        ' The ID of the package just inserted, used by the subscription and the usage row.
        Dim pk = Valore("SELECT MAX(ID) FROM Pacchetti").ToString()
        Esegui("INSERT INTO Abbonamenti (IDPacchetto,IDCliente,DataInserimento,Prezzo) VALUES (" & pk & "," & idc & ",'" & Date.Today.ToString("yyyy-MM-dd") & " 00:00:00',50)")
        ' One use of P1 uses up the package's single product, while S1 has no use yet.
        Esegui("INSERT INTO StatisticheClienti (IDServito,IDCliente,IDServizio,IDProdotto,IDOperatore,IDPacchetto,Data,QTA,Checkx,IVA,Sconto) VALUES " &
               "('1','" & idc & "','','P1','1','" & pk & "','" & Date.Today.ToString("yyyy-MM-dd") & " 00:00:00',1,'NO',22,0)")
        Ui(Sub() My.Forms.Principale.ClientiToolStripMenuItem1.PerformClick())
        Ui(Sub()
               Dim a = My.Forms.AnagraficaClienti
               a.Button4.PerformClick()
               a.DataGridView1.CurrentCell = a.DataGridView1.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(2).Value) = "D'Angelo").Cells(2)
               a.Button5.PerformClick()
           End Sub)
        ' The package is partly used (blue), not used up (red).
        Assert.Equal(Drawing.Color.Blue, Ui(Function() My.Forms.SchedaCliente.DataGridView2.Rows(0).Cells(2).Style.ForeColor))
        ' Earlier messages are dropped before the note is saved.
        Messaggi()
        ' An apostrophe as the 250th character of a note: the note is cut into 250-character parts.
        Ui(Sub()
               Dim f = My.Forms.SchedaCliente
               f.Button5.PerformClick()
               f.TextBox16.Text = "Taglio"
               f.ComboBox2.SelectedIndex = 10
               ' 249 letters plus the apostrophe make exactly 250 characters, then b. The
               ' apostrophe must be stored once, at the end of the first part.
               f.TextBox26.Text = New String("a"c, 249) & "'b"
               f.Button9.PerformClick()
           End Sub)
        ' The note is split after the apostrophe: Nota1 ends with it and Nota2 holds b.
        Assert.Equal(New String("a"c, 249) & "'|b", Valore("SELECT Nota1||'|'||Nota2 FROM Scadenzario WHERE Cliente=" & idc))
        Dim giorno = Ui(Function()
                            Dim f = My.Forms.SchedaCliente
                            ' Row 0 is the appointment just saved; selecting it loads it for
                            ' editing.
                            Clic(f, f.DataGridView4, 0)
                            f.TextBox26.Text = New String("c"c, 249) & "'d"
                            f.DateTimePicker5.Value = New Date(2027, 1, 15)
                            f.Button8.PerformClick()
                            ' The date is formatted by CStr under the current culture, so the
                            ' expected text follows the same format as the log.
                            Return CStr(New Date(2027, 1, 15))
                        End Function)
        ' The same cut at 250 characters holds when an appointment is edited.
        Assert.Equal(New String("c"c, 249) & "'|d", Valore("SELECT Nota1||'|'||Nota2 FROM Scadenzario WHERE Cliente=" & idc))
        ' The log of the change names the appointment's day.
        Assert.EndsWith(" Del " & giorno & " Ore:10:00", CStr(Valore("SELECT Testo FROM Operazioni WHERE Testo LIKE 'Modificato il contatto:%'")))
        ' A price change of a sale: the log names the customer as written.
        Ui(Sub()
               Dim f = My.Forms.SchedaCliente
               f.Button13.PerformClick()
               Clic(f, f.DataGridView3, 0)
               f.TextBox20.Text = "9,00"
               ' Button13 lists the sales, and row 0 is the one inserted above. Button14 saves its
               ' new price.
               f.Button14.PerformClick()
           End Sub)
        Assert.Contains(" D'Angelo Rita IN Q.tà", CStr(Valore("SELECT Testo FROM Operazioni WHERE Testo LIKE 'Modificata operazione Vendita Cli:%'")))
        ' No step in this test raised the program's unexpected-error message.
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Ui(Sub() My.Forms.SchedaCliente.Close())
    End Sub

End Class
