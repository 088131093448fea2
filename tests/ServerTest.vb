''' <summary>Goods with invoice, cart, marketing, rentals, contracts, cash book, users and letters in server mode.</summary>
Public Class ServerTest

    ' A user's click on a row of a grid: the current cell moves there, then the form's handler runs.
    Private Shared Sub Clic(f As Form, g As DataGridView, riga As Integer, Optional evento As String = "CellClick")
        ' Column 1 is made current before the handler runs, so a handler that reads the grid's
        ' current cell or row sees the clicked row; the event args name the same column 1 and row.
        g.CurrentCell = g.Rows(riga).Cells(1)
        ' The handler is looked up by name among non-public instance methods, built as grid name,
        ' underscore, event: DataGridView2 with "CellDoubleClick" gives
        ' DataGridView2_CellDoubleClick. If no such method exists, GetMethod returns Nothing and
        ' the Invoke call fails.
        f.GetType().GetMethod(g.Name & "_" & evento, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
            Invoke(f, {g, New DataGridViewCellEventArgs(1, riga)})
    End Sub

    ' Server mode on a new server with its administrator, one operator and one customer.
    Private Shared Sub ModoServer()
        Pronto()
        AvviaServer()
        ' These two rows are what later tests build on: the zCarrello test expects the sale
        ' counted for this one operator and customer, and the zLettere test finds the customer by
        ' surname 'Neri'.
        Server("INSERT INTO Dipendenti (Cognome,Nome) VALUES ('OPERATORE','UNO')")
        ' The tax code is left empty here. The zContratti test later sets it with an UPDATE that
        ' has no WHERE clause, which reaches only this row because it is the only customer at that
        ' point.
        Server("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,CodiceFiscale,DataNascita,SESSO,DomVia,DomN,DomCAP,DomCitta,DomProvincia,Piva) VALUES ('','Neri','Ugo','','1980-05-04','M','Roma','3','40100','Bologna','BO','')")
    End Sub

    ' Loads quantita pieces of a new product through Prodotti > Carico Prodotti (zCaricoMerce).
    Private Shared Sub Carica(codbar As String, codint As String, descrizione As String, quantita As Integer)
        ' Opening the form is its own step, so zCaricoMerce is shown before the next block fills
        ' its fields.
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem21.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.zCaricoMerce
               f.TextBox1.Text = codbar
               f.TextBox2.Text = codint
               f.TextBox3.Text = descrizione
               ' Amounts are typed with a decimal comma. Every product loaded through Carica gets
               ' the same 1,50 and 3,00, so tests that need other prices write them into Table20
               ' themselves.
               f.TextBox4.Text = "1,50"
               f.TextBox9.Text = "3,00"
               ' The zCarrello test loads 10 pieces and sells 2, and then expects 8 in the
               ' product's row.
               f.TextBox13.Text = CStr(quantita)
               f.Button1.PerformClick()
           End Sub)
    End Sub

    ' Loads 3 pieces of a new product in the open zCaricoMerceConFattura; riga adds its invoice line with VAT 22.
    Private Shared Sub CaricaInFattura(codbar As String, descrizione As String, riga As Boolean)
        ' No goods type: the form asks whether to load all the same.
        Risposte(MsgBoxResult.Yes)
        ' The Yes answer is queued before this block, so it is ready when Button1 raises its
        ' question.
        Ui(Sub()
               Dim f = My.Forms.zCaricoMerceConFattura
               f.TextBox1.Text = codbar
               f.TextBox3.Text = descrizione
               f.TextBox4.Text = "1,00"
               f.TextBox9.Text = "2,00"
               ' ComboBox8 gives the goods their VAT rate of 22. ComboBox6 further down sets the
               ' rate of the invoice line separately.
               f.ComboBox8.SelectedItem = "22"
               f.TextBox13.Text = "3"
               ' Button1 loads the goods, and Button7 then adds the invoice line. With riga False
               ' the goods enter stock, but the invoice gets no line for them.
               f.Button1.PerformClick()
               If riga Then
                   f.ComboBox6.SelectedItem = "22"
                   f.Button7.PerformClick()
               End If
           End Sub)
    End Sub

    ''' <summary>
    ''' The first product is loaded before any unit exists and gets no invoice line. PZ and KG are
    ''' then created, the form is reopened, and two products with lines are loaded before the
    ''' invoice is registered.
    ''' </summary>
    <Fact>
    Public Sub zCaricoMerceConFattura_SenzaMisure_PoiDueProdottiInFattura()
        ModoServer()
        ' With no unit yet the goods load; once units exist, each product's line takes the first.
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem27.PerformClick())
        Messaggi()
        CaricaInFattura("8001234567934", "Compasso", False)
        Assert.Contains("La merce è stata caricata.", Messaggi())
        ' Loading the goods alone still writes a movement of 3 pieces, the quantity
        ' CaricaInFattura types into TextBox13.
        Assert.Equal(3, CInt(Server("SELECT Quantita FROM Movimenti m JOIN Merce g ON g.ID=m.Merce WHERE g.CODBAR='8001234567934'")))
        Ui(Sub() My.Forms.Principale.MisureToolStripMenuItem1.PerformClick())
        ' PZ is created before KG, so it is the first unit, and both invoice lines are expected to
        ' carry PZ.
        For Each n In {"PZ", "KG"}
            Ui(Sub()
                   My.Forms.zGestMisura.TextBox2.Text = n
                   My.Forms.zGestMisura.Button3.PerformClick()
               End Sub)
        Next
        ' Closing and reopening the form comes after the units exist, and both later lines show
        ' PZ.
        Ui(Sub() My.Forms.zCaricoMerceConFattura.Close())
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem27.PerformClick())
        CaricaInFattura("8001234567941", "Goniometro", True)
        CaricaInFattura("8001234567958", "Gomma", True)
        Ui(Sub()
               Dim f = My.Forms.zCaricoMerceConFattura
               f.TextBox20.Text = "Cartoleria Srl"
               f.Button8.PerformClick()
           End Sub)
        ' All messages from the three loads and the registration are checked together, so an error
        ' from any step fails the test.
        Dim m = Messaggi()
        Assert.DoesNotContain(m, Function(x) x.StartsWith("Unexpected error"))
        Assert.Contains("Fattura Registrata", m)
        ' The query reads the lines of the newest received invoice (max ID) in ID order, joined by
        ' '|'. Compasso was loaded with riga False, so only two lines are expected.
        Assert.Equal("PZ Goniometro|PZ Gomma", Server("SELECT group_concat(concat(Un,' ',trim(Descrizione)) ORDER BY ID SEPARATOR '|') FROM ContenutoFatturaR WHERE Fattura=(SELECT max(ID) FROM FattureR)"))
    End Sub

    ''' <summary>
    ''' A product with 10 pieces is added to the cart with quantity 2, and the cart is confirmed.
    ''' The test then checks the open-cart count, the unload movement, the operator and customer
    ''' statistics, and the stock shown in the grid.
    ''' </summary>
    <Fact>
    Public Sub zCarrello_AggiungiConfermaEVendi()
        ModoServer()
        Const SQUADRA As String = "8001234567965"
        Carica(SQUADRA, "SQ30", "Squadra 30 cm", 10)
        Ui(Sub() My.Forms.Principale.CarrelloToolStripMenuItem.PerformClick())
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.zCarrello
               ' The row is found by its barcode in column 2 rather than by position, so the test
               ' does not depend on the grid's order.
               Dim riga = f.DataGridView2.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(2).Value) = SQUADRA).Index
               Clic(f, f.DataGridView2, riga, "CellDoubleClick")
               f.TextBox8.Text = "2"
               f.Button1.PerformClick()
           End Sub)
        Assert.Contains("Prodotto Aggiunto al Carrello!", Messaggi())
        ' An unfinished cart (Concluso=0) exists after the add. After confirmation, none is left.
        Assert.Equal(1L, CLng(Server("SELECT count(*) FROM Carrelli WHERE Concluso=0")))
        ' The Yes answer is queued for the question Button2 asks before it confirms and sells.
        Risposte(MsgBoxResult.Yes)
        Ui(Sub() My.Forms.zCarrello.Button2.PerformClick())
        Dim m = Messaggi()
        Assert.DoesNotContain(m, Function(x) x.StartsWith("Unexpected error"))
        Assert.Contains("Carrello Confermato e Venduto.", m)
        Assert.Equal(0L, CLng(Server("SELECT count(*) FROM Carrelli WHERE Concluso=0")))
        ' The newest movement of the product, by descending ID, must be SCARICO of 2 dated today.
        ' DATE() gives yyyy-MM-dd, which matches the format used on the left side.
        Assert.Equal("SCARICO 2 " & Date.Today.ToString("yyyy-MM-dd"), Server("SELECT concat(Tipologia,' ',Quantita,' ',DATE(m.Data)) FROM Movimenti m JOIN Merce g ON g.ID=m.Merce WHERE g.CODBAR='" & SQUADRA & "' ORDER BY m.ID DESC LIMIT 1"))
        ' There is no WHERE clause here because the fresh database holds only this cart row.
        Assert.Equal("SQ30", Server("SELECT CodInt FROM Carrelli"))
        ' The sale goes to the operator and to the customer.
        Assert.Equal("2 2", Server("SELECT concat((SELECT Qta FROM StatDip),' ',(SELECT Qta FROM StatCli))"))
        ' Column 10 of the product's row is expected to show 8, which is the 10 loaded less the 2
        ' sold.
        Assert.Equal(8.0, Ui(Function() CDbl(My.Forms.zCarrello.DataGridView2.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(2).Value) = SQUADRA).Cells(10).Value)))
    End Sub

    ''' <summary>
    ''' Goods loaded without a supplier are computed over the last three days, and the total stays
    ''' 0. A Table20 row with no category or supplier then appears in the goods summary.
    ''' </summary>
    <Fact>
    Public Sub zMarketing_CalcolaConMerceSenzaFornitore()
        ModoServer()
        Carica("8001234567972", "RI20", "Righello", 5)
        Ui(Sub() My.Forms.Principale.StatisticheVenditeToolStripMenuItem.PerformClick())
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.zMarketing
               ' The range runs from three days back to today, so it includes the load made
               ' moments earlier.
               f.DateTimePicker4.Value = Date.Today.AddDays(-3)
               f.DateTimePicker3.Value = Date.Today
               f.CheckBox2.Checked = True
               f.CheckBox3.Checked = True
               f.Button4.PerformClick()
           End Sub)
        ' Goods loaded without a supplier stay out of the totals.
        Assert.DoesNotContain(Messaggi(), Function(x) x.StartsWith("Unexpected error"))
        Assert.Equal("0", Ui(Function() My.Forms.zMarketing.TextBox12.Text))
        ' Goods stored with no category and no supplier count in the goods summary.
        Server("INSERT INTO Table20 (CODICE,CampoA1,CampoV1,CampoV2,CampoN1,CampoN2) VALUES (1,'8001234567972','2','3',5,1)")
        ' Button2 recomputes after the Table20 row is in place. The expected "5" equals the
        ' CampoN1 value written there.
        Ui(Sub() My.Forms.zMarketing.Button2.PerformClick())
        Assert.Equal("5", Ui(Function() My.Forms.zMarketing.TextBox1.Text))
    End Sub

    ''' <summary>
    ''' Two bikes are saved at one rental point. One is rented, its start moved a day earlier, and
    ''' it is then returned to a second point, which moves the bike there.
    ''' </summary>
    <Fact>
    Public Sub zNoleggio_ProdottiNoleggioERiconsegna()
        ModoServer()
        ' The point gets the explicit ID 5, the only point that exists while the products are
        ' saved.
        Server("INSERT INTO NoleggioPunti (ID,Denominazione,Telefono,Indirizzo) VALUES (5,'Punto Centro','051111','Via Roma 1')")
        ' Each save reloads the one rental point and selects it again.
        Ui(Sub() My.Forms.Principale.ProdottiPerNoleggioToolStripMenuItem.PerformClick())
        Messaggi()
        ' The same form saves both bikes at Punto Centro, one after the other.
        For Each p In {"BICI01", "BICI02"}
            Ui(Sub()
                   Dim f = My.Forms.zNoleggioProdotti
                   f.TextBox2.Text = p
                   f.TextBox3.Text = "Bicicletta"
                   f.ComboBox1.SelectedItem = "Punto Centro"
                   f.Button1.PerformClick()
               End Sub)
        Next
        Assert.DoesNotContain(Messaggi(), Function(x) x.StartsWith("Unexpected error"))
        ' The values are ordered by product ID, so "BICI01 Punto Centro|BICI02 Punto Centro"
        ' follows the save order.
        Assert.Equal("BICI01 Punto Centro|BICI02 Punto Centro", Server("SELECT group_concat(concat(p.Identificativo,' ',n.Denominazione) ORDER BY p.ID SEPARATOR '|') FROM NoleggioProdotti p JOIN NoleggioPunti n ON n.ID=p.IDPunto"))
        ' Punto Mare is added only after the products are saved, and it is used later as the
        ' return point.
        Server("INSERT INTO NoleggioPunti (Denominazione,Telefono,Indirizzo) VALUES ('Punto Mare','0541222','Lungomare 5')")
        ' Days above 12: the rental starts on the 25th of March, then on the 24th, and comes back on the 26th.
        Dim inizio As New Date(Date.Today.Year, 3, 25)
        Ui(Sub() My.Forms.Principale.GestioneNoleggioToolStripMenuItem.PerformClick())
        Messaggi()
        ' Three Yes answers are queued for the questions raised while the next block starts the
        ' rental.
        Risposte(MsgBoxResult.Yes, MsgBoxResult.Yes, MsgBoxResult.Yes)
        Ui(Sub()
               Dim f = My.Forms.zNoleggio
               Clic(f, f.DataGridView1, 0)
               Clic(f, f.DataGridView2, 0)
               f.Button8.PerformClick()
               f.TextBox3.Text = "4111111111111111"
               f.NumericUpDown2.Value = 10
               ' The start is 25 March of the current year. With a day of 25, a date whose day and
               ' month were swapped could not be read as the same date.
               f.DateTimePicker1.Value = inizio
               f.Button2.PerformClick()
           End Sub)
        Assert.DoesNotContain(Messaggi(), Function(x) x.StartsWith("Unexpected error"))
        ' Only one rental is open, so this query returns a single row.
        Assert.Equal(inizio, Server("SELECT Inizio FROM Noleggio WHERE Concluso=0"))
        Assert.Equal("BICI01", Server("SELECT p.Identificativo FROM NoleggioProdottiPerStorico s JOIN NoleggioProdotti p ON p.ID=s.IDProdotto"))
        ' The start moved a day earlier through Modifica.
        Risposte(MsgBoxResult.Yes)
        Ui(Sub()
               Dim f = My.Forms.zNoleggio
               ' Row 0 of DataGridView3 is the open rental, and it is selected before the start
               ' date changes.
               Clic(f, f.DataGridView3, 0)
               f.DateTimePicker1.Value = inizio.AddDays(-1)
               f.Button6.PerformClick()
           End Sub)
        Assert.DoesNotContain(Messaggi(), Function(x) x.StartsWith("Unexpected error"))
        ' The stored start must now be 24 March.
        Assert.Equal(inizio.AddDays(-1), Server("SELECT Inizio FROM Noleggio WHERE Concluso=0"))
        Risposte(MsgBoxResult.Yes)
        Ui(Sub()
               Dim f = My.Forms.zNoleggio
               Clic(f, f.DataGridView3, 0)
               ' Return on 26 March at Punto Mare. After Button4, the rental is concluded with
               ' that end date, and BICI01 is now at Punto Mare.
               f.DateTimePicker2.Value = inizio.AddDays(1)
               f.ComboBox8.SelectedItem = "Punto Mare"
               f.Button4.PerformClick()
           End Sub)
        Assert.DoesNotContain(Messaggi(), Function(x) x.StartsWith("Unexpected error"))
        Assert.Equal(inizio.AddDays(1), Server("SELECT Fine FROM Noleggio WHERE Concluso=1"))
        Assert.Equal("BICI01 Punto Mare", Server("SELECT concat(p.Identificativo,' ',n.Denominazione) FROM NoleggioProdotti p JOIN NoleggioPunti n ON n.ID=p.IDPunto WHERE p.Identificativo='BICI01'"))
    End Sub

    ''' <summary>
    ''' The customer's quote and invoice are linked by tax code and shown in their grids. A contract
    ''' type is then created, and two contracts of that type are saved, both of which appear in the
    ''' list.
    ''' </summary>
    <Fact>
    Public Sub zContratti_DueContratti()
        ModoServer()
        ' The customer's quote and invoice, found by tax code, fill their grids.
        Server("UPDATE Anagrafica SET CodiceFiscale='NREUGO80E04A944X'")
        ' The quote has ID 7, number 3, on 5/6/2026, and the invoice has ID 9, number 4, on
        ' 6/6/2026. Both are tied to the customer through the CF column of their link tables.
        Server("INSERT INTO Preventivi (ID,Numero,Giorno,Mese,Anno) VALUES (7,3,5,6,2026)")
        Server("INSERT INTO ClientePreventivo (Fattura,CF) VALUES (7,'NREUGO80E04A944X')")
        Server("INSERT INTO Fatture (ID,Numero,Giorno,Mese,Anno) VALUES (9,4,6,6,2026)")
        Server("INSERT INTO ClienteFattura (Fattura,CF) VALUES (9,'NREUGO80E04A944X')")
        Ui(Sub() My.Forms.Principale.ContrattiToolStripMenuItem.PerformClick())
        Assert.DoesNotContain(Messaggi(), Function(x) x.StartsWith("Unexpected error"))
        ' Each grid's first row is read as ID, number and Giorno/Mese/Anno. The quote gives "7 3
        ' 5/6/2026".
        Assert.Equal({"7 3 5/6/2026", "9 4 6/6/2026"}, Ui(Function() {My.Forms.zContratti.DataGridView4, My.Forms.zContratti.DataGridView5}.
                         Select(Function(g) g.Rows(0).Cells(0).Value & " " & g.Rows(0).Cells(1).Value & " " & g.Rows(0).Cells(2).Value).ToArray()))
        Ui(Sub()
               Dim f = My.Forms.zContratti
               f.TextBox2.Text = "Assistenza annuale"
               f.TextBox3.Text = "Contratto di assistenza"
               ' Button1 saves "Assistenza annuale", and the loop below then selects it in
               ' ComboBox3.
               f.Button1.PerformClick()
           End Sub)
        Messaggi()
        ' Both contracts share the type and the amount 120,00. Only the object text differs.
        For Each oggetto In {"Assistenza cassa", "Assistenza bilancia"}
            Ui(Sub()
                   Dim f = My.Forms.zContratti
                   f.ComboBox3.SelectedItem = "Assistenza annuale"
                   f.TextBox34.Text = oggetto
                   f.TextBox35.Text = "120,00"
                   f.Button11.PerformClick()
               End Sub)
        Next
        Dim m = Messaggi()
        ' The second save lists both contracts.
        Assert.Equal(2, m.Where(Function(x) x = "Contratto Inserito!").Count())
        ' Column 3 of DataGridView1 must list the two objects in the order they were saved.
        Assert.Equal({"Assistenza cassa", "Assistenza bilancia"}, Ui(Function() My.Forms.zContratti.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(3).Value)).ToArray()))
    End Sub

    ''' <summary>
    ''' One income and one expense are entered with different VAT rates. The grid must keep each
    ''' row's rate, and the two totals must use them.
    ''' </summary>
    <Fact>
    Public Sub zPrimaNota_IvaDiOgniRiga()
        ModoServer()
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem4.PerformClick())
        Messaggi()
        ' Each entry holds the movement type, the amount with a decimal comma, and the VAT rate.
        For Each r In {({"Entrata", "100,00", "10"}), ({"Uscita", "50,00", "22"})}
            Ui(Sub()
                   Dim f = My.Forms.zPrimaNota
                   ' The date is typed as dd/MM/yyyy text.
                   f.TextBox2.Text = Date.Today.ToString("dd/MM/yyyy")
                   f.TextBox3.Text = "Movimento " & r(0)
                   f.ComboBox1.SelectedItem = r(0)
                   f.TextBox5.Text = r(1)
                   f.ComboBox2.SelectedItem = r(2)
                   f.Button1.PerformClick()
               End Sub)
        Next
        Assert.DoesNotContain(Messaggi(), Function(x) x.StartsWith("Unexpected error"))
        ' Each row keeps its own VAT rate: 10% of 100,00 in, 22% of 50,00 out.
        Assert.Equal({"10", "22"}, Ui(Function() My.Forms.zPrimaNota.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(5).Value)).ToArray()))
        ' The expected values come from each row's own rate: 10% of 100,00 is 10 and 22% of 50,00
        ' is 11.
        Assert.Equal({"10", "11"}, Ui(Function() {My.Forms.zPrimaNota.TextBox6.Text, My.Forms.zPrimaNota.TextBox8.Text}))
    End Sub

    ''' <summary>
    ''' A user's data is changed and saved. The form reports "Dati Modificati", and the operation
    ''' log names the user who did it.
    ''' </summary>
    <Fact>
    Public Sub zModificaUtente_OperazioneDellAmministratore()
        ModoServer()
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem50.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.zModificaUtente
               f.ComboBox2.Text = "Mario"
               f.TextBox9.Text = "pass1"
               f.Button2.PerformClick()
               f.TextBox7.Text = "3331234567"
               ' Button2 runs before the phone field is set, and Button1 then saves the change.
               f.Button1.PerformClick()
           End Sub)
        ' The next query doubles the apostrophe in 'Modificato l''Utente' so that it stays inside
        ' the SQL string.
        Assert.Equal("Dati Modificati", Ui(Function() My.Forms.zModificaUtente.TextBox8.Text))
        ' The change is logged under the administrator's name.
        Assert.Equal("Mario", Server("SELECT Utente FROM Operazioni WHERE Testo LIKE 'Modificato l''Utente: Mario%'"))
    End Sub

    ''' <summary>
    ''' The birthday search must match day and month in the right order, and the notes search must
    ''' leave out the row whose company name is 'Cliente Occasionale'.
    ''' </summary>
    <Fact>
    Public Sub zAnagraficaClienti_Compleanni_E_NoteSenzaOccasionali()
        ModoServer()
        ' CompleannoA was born 5 March and has a note. CompleannoB was born 3 May, the same digits
        ' swapped. The occasional customer has the same note in Nota2.
        Server("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,DataNascita,Nota1,Nota2) VALUES " &
               "('','CompleannoA','Ada','1980-03-05','nota festa',''),('','CompleannoB','Bea','1980-05-03','','')," &
               "('Cliente Occasionale','CompleannoOcc','','1970-01-01','','nota festa')")
        Ui(Sub() My.Forms.Principale.ClientiToolStripMenuItem1.PerformClick())
        ' A lambda is used so each call reads the grid's surnames afresh after a search.
        Dim cognomi = Function() Ui(Function() My.Forms.zAnagraficaClienti.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(2).Value)).ToArray())
        ' Born on 5 March: listed on 5 March, not on 3 May.
        Ui(Sub()
               Dim f = My.Forms.zAnagraficaClienti
               f.RadioButton2.Checked = True
               f.TextBox1.Text = "Compleanno"
               ' A search on 5 March 2026 must list only CompleannoA. Listing CompleannoB would
               ' mean day and month were swapped.
               f.DateTimePicker1.Value = New Date(2026, 3, 5)
               f.Button7.PerformClick()
           End Sub)
        Assert.Equal({"CompleannoA"}, cognomi())
        ' One result gives the singular label text.
        Assert.Equal("1 elemento trovato", Ui(Function() My.Forms.zAnagraficaClienti.Label3.Text))
        ' Birthday search with the notes option.
        Ui(Sub()
               Dim f = My.Forms.zAnagraficaClienti
               f.RadioButton5.Checked = True
               f.TextBox1.Text = "nota festa"
               ' Both CompleannoA and the occasional customer hold "nota festa", yet only
               ' CompleannoA is expected.
               f.Button7.PerformClick()
           End Sub)
        Assert.Equal({"CompleannoA"}, cognomi())
        ' The notes search leaves the occasional customer out.
        Ui(Sub() My.Forms.zAnagraficaClienti.Button4.PerformClick())
        ' Button4 must give the same single result.
        Assert.Equal({"CompleannoA"}, cognomi())
    End Sub

    ''' <summary>
    ''' A letter is opened from the customer card. The test checks the recipient block, the printed
    ''' rows of a text that ends with a line break, and the outcome after the customer is deleted.
    ''' </summary>
    <Fact>
    Public Sub zLettere_DallaSchedaCliente()
        ModoServer()
        ' A DatiFatture row with ID 1 is inserted before any letter form is opened.
        Server("INSERT INTO DatiFatture (ID,Nome,Via,N,CAP,Citta,Stato,Piva,CF) VALUES (1,'Negozio Prova Srl','Via Roma','10','00100','Roma (RM)','Italia','01234567890','01234567890')")
        Ui(Sub() My.Forms.Principale.ClientiToolStripMenuItem1.PerformClick())
        Ui(Sub()
               Dim a = My.Forms.zAnagraficaClienti
               ' The customer's row is made current by surname before Button5 opens
               ' zSchedaCliente, which Button20 is then clicked on.
               a.DataGridView1.CurrentCell = a.DataGridView1.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(2).Value) = "Neri").Cells(2)
               a.Button5.PerformClick()
           End Sub)
        Messaggi()
        ' The ID is kept both to compare with the letter's TextBox1 and to delete the customer
        ' later.
        Dim id = Server("SELECT ID FROM Anagrafica WHERE Cognome='Neri'")
        Ui(Sub() My.Forms.zSchedaCliente.Button20.PerformClick())
        Assert.DoesNotContain(Messaggi(), Function(x) x.StartsWith("Unexpected error"))
        Assert.True(Ui(Function() My.Forms.zLettere.Visible))
        Assert.Equal(CStr(id), Ui(Function() My.Forms.zLettere.TextBox1.Text))
        ' The recipient block is built from DomVia, DomN, DomCAP, DomCitta and DomProvincia:
        ' 'Roma', '3', '40100', 'Bologna' and 'BO' give "Via Roma N°3 CAP 40100" and "Bologna
        ' (BO)".
        Assert.Equal("Neri Ugo" & vbNewLine & "Via Roma N°3 CAP 40100" & vbNewLine & "Bologna (BO)", Ui(Function() My.Forms.zLettere.TextBox4.Text))
        ' A text ending with a line break keeps its last words in the rows that Anteprima prints.
        Assert.Equal({"Gentile cliente,", "grazie per l'acquisto."}, Ui(Function()
                                                                             Dim l = My.Forms.zLettere
                                                                             ' The text ends with vbCrLf. After PreparaRighe
                                                                             ' runs, exactly two non-new rows are expected, each
                                                                             ' holding a full line.
                                                                             l.TextBox3.Text = "Gentile cliente," & vbCrLf & "grazie per l'acquisto." & vbCrLf
                                                                             l.GetType().GetMethod("PreparaRighe", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(l, Nothing)
                                                                             Return l.DataGridView3.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells(1).Value)).ToArray()
                                                                         End Function))
        ' A customer removed meanwhile: the blank recipient lines go to the recipient, the subject stays empty.
        Ui(Sub() My.Forms.zLettere.Close())
        ' The row is deleted straight on the server while the customer card stays open, and
        ' Button20 is then clicked again on that card.
        Server("DELETE FROM Anagrafica WHERE ID=" & id)
        Ui(Sub() My.Forms.zSchedaCliente.Button20.PerformClick())
        Assert.Contains("I dati del cliente sono stati rimossi dal Database!!!", Messaggi())
        Assert.Equal("", Ui(Function() My.Forms.zLettere.TextBox2.Text))
        Assert.NotEqual("", Ui(Function() My.Forms.zLettere.TextBox4.Text))
    End Sub

    ' Cancella DDT (zDelDDT) on a DDT whose only line is exempt: once a right click removes it, no
    ' exempt line is left and the exemption combo is enabled again.
    <Fact>
    Public Sub zCancellaDDT_TolteLeRigheEsentiEsenzioneLibera()
        ' A DDT is made for today whose only line has VAT rate 0. A left click must leave the
        ' exemption combo disabled, and a confirmed right click must empty the grid and enable the
        ' combo.
        ModoServer()
        Dim oggi = Date.Today
        Server("INSERT INTO DDT (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,nota01) VALUES (1," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Contanti',0,0,0,'','')")
        ' The line is attached to the newest DDT through max(ID), and its AliquotaIVA of 0 makes
        ' it the exempt line.
        Server("INSERT INTO ContenutoDDT (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE) VALUES ((SELECT max(ID) FROM DDT),'Libro','PZ',1,10,0,0,'')")
        Ui(Sub() My.Forms.Principale.CancellaToolStripMenuItem.PerformClick())
        Messaggi()
        ' premi makes row 0 current and then calls the grid's MouseDown handler with the given
        ' button, one click at 0,0 and no wheel delta.
        Dim premi = Sub(tasto As MouseButtons)
                        Dim f = My.Forms.zDelDDT
                        f.DataGridView1.CurrentCell = f.DataGridView1.Rows(0).Cells(1)
                        f.GetType().GetMethod("DataGridView1_MouseDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                            Invoke(f, {f.DataGridView1, New MouseEventArgs(tasto, 1, 0, 0, 0)})
                    End Sub
        Ui(Sub()
               ' The year is set first and the month second, using today's values, so the DDT
               ' inserted above is the one expected in DataGridView1.
               Voce(My.Forms.zDelDDT.ComboBox1, oggi.Year)
               Voce(My.Forms.zDelDDT.ComboBox9, oggi.Month)
               premi(MouseButtons.Left)
           End Sub)
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        ' With the exempt line still present, ComboBox6 must be disabled.
        Assert.False(Ui(Function() My.Forms.zDelDDT.ComboBox6.Enabled))
        ' The Yes answer confirms the removal asked for by the right click.
        Risposte(MsgBoxResult.Yes)
        Ui(Sub() premi(MouseButtons.Right))
        Assert.Equal(0, Ui(Function() My.Forms.zDelDDT.DataGridView1.Rows.Count))
        Assert.True(Ui(Function() My.Forms.zDelDDT.ComboBox6.Enabled))
        Ui(Sub() My.Forms.zDelDDT.Close())
    End Sub

    ' Statistiche vendite (zMarketing) with two goods of one category, one in warehouse 3: price
    ' bands follow a top price with decimals, each line of the category names its warehouse, and the
    ' stock between two dates is computed.
    <Fact>
    Public Sub zMarketing_CategoriaInDueMagazziniEFasceDiPrezzo()
        ' Two products of one category are placed, one in warehouse 3. The price bands follow a
        ' top price of 9,50, the category lines name their warehouses, and the stock check over a
        ' date range gives the same lines.
        ModoServer()
        ' Only warehouses 2 and 3 are inserted here. The lines expected below show warehouse 1 as
        ' "Magazzino".
        Server("INSERT INTO Magazzino (ID,Nome) VALUES (2,'Secondo'),(3,'Deposito')")
        Carica("8001234567989", "PE10", "Penna", 4)
        Carica("8001234567996", "MA20", "Matita", 6)
        ' Their rows of Table20: Penna at 3,00 in the main warehouse, Matita at 9,50 in warehouse 3.
        Server("INSERT INTO Table20 (CODICE,CampoA1,CampoA3,CampoA6,CampoA11,CampoV1,CampoV2,CampoN1,CampoN2) SELECT ID,CODBAR,'Penna','Cancelleria','','1,50','3,00',4,1 FROM Merce WHERE CODBAR='8001234567989'")
        ' In these rows, CampoN1 holds the quantity (4 and 6), CampoN2 the warehouse (1 and 3),
        ' and CampoV2 the price as comma text (3,00 and 9,50).
        Server("INSERT INTO Table20 (CODICE,CampoA1,CampoA3,CampoA6,CampoA11,CampoV1,CampoV2,CampoN1,CampoN2) SELECT ID,CODBAR,'Matita','Cancelleria','','1,50','9,50',6,3 FROM Merce WHERE CODBAR='8001234567996'")
        Ui(Sub() My.Forms.Principale.StatisticheVenditeToolStripMenuItem.PerformClick())
        Messaggi()
        ' A top price of 9,50 gives bands of 1, one for each product.
        Ui(Sub() Voce(My.Forms.zMarketing.ComboBox1, "*Tutti*"))
        ' Only bands with a non-zero column 3 are kept. The 3,00 product falls in band "3 - 3"
        ' with its 4 pieces, and the 9,50 product in "9 - 9" with 6.
        Assert.Equal({"3 - 3 4", "9 - 9 6"}, Ui(Function() My.Forms.zMarketing.DataGridView4.Rows.Cast(Of DataGridViewRow)().
                                                   Where(Function(r) CDbl(r.Cells(3).Value) > 0).Select(Function(r) CStr(r.Cells(1).Value) & " " & CStr(r.Cells(3).Value)).ToArray()))
        ' Name, quantity and warehouse are sorted, so the grid's own order does not matter.
        Dim righe = Function() Ui(Function() My.Forms.zMarketing.DataGridView3.Rows.Cast(Of DataGridViewRow)().
                                      Select(Function(r) CStr(r.Cells(2).Value) & " " & CStr(r.Cells(4).Value) & " " & CStr(r.Cells(5).Value)).OrderBy(Function(x) x).ToArray())
        Ui(Sub() Voce(My.Forms.zMarketing.ComboBox2, "Cancelleria"))
        Assert.Equal({"Matita 6 Deposito", "Penna 4 Magazzino"}, righe())
        Ui(Sub()
               ' The end date is set to tomorrow and CheckBox1 is checked. The lines must match
               ' the ones shown before.
               My.Forms.zMarketing.DateTimePicker2.Value = Date.Today.AddDays(1)
               My.Forms.zMarketing.CheckBox1.Checked = True
           End Sub)
        Assert.DoesNotContain(Messaggi(), Function(x) x.StartsWith("Unexpected error"))
        Assert.Equal({"Matita 6 Deposito", "Penna 4 Magazzino"}, righe())
    End Sub

    ''' <summary>
    ''' A move out of a warehouse that no longer exists must still be written in the goods history.
    ''' </summary>
    <Fact>
    Public Sub zStoricoMerce_MovimentoDiUnMagazzinoCancellato()
        ModoServer()
        Carica("8001234567989", "CO12", "Colla", 4)
        ' The goods left warehouse 7, which was then deleted.
        Server("INSERT INTO Movimenti (Merce,Data,Tipologia,Quantita,Magazzino1,Magazzino2) SELECT ID,NOW(),'SPOSTAMENTO',4,7,1 FROM Merce WHERE CODBAR='8001234567989'")
        Ui(Sub() My.Forms.Principale.StoricoMerceToolStripMenuItem.PerformClick())
        Dim righe = Ui(Function()
                           Dim f = My.Forms.zStoricoMerce
                           f.TextBox1.Text = "8001234567989"
                           f.Button1.PerformClick()
                           Return f.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(2).Value)).ToList()
                       End Function)
        ' Warehouse 7 has no row and is shown as "NON PIÙ PRESENTE.", while warehouse 1 shows as
        ' "MAGAZZINO". The product name is wrapped in doubled single quotes.
        Assert.Contains("Effettuato SPOSTAMENTO di n°4 ''Colla'' dal magazzino NON PIÙ PRESENTE. al magazzino MAGAZZINO", righe)
    End Sub

    ''' <summary>
    ''' Two rental products are stored, one at a point that was deleted. Both the product list and
    ''' the rental management must load it, and the other product's point name must appear in its
    ''' row.
    ''' </summary>
    <Fact>
    Public Sub zNoleggio_ProdottoDiUnPuntoCancellato()
        ModoServer()
        Server("INSERT INTO NoleggioPunti (ID,Denominazione,Telefono,Indirizzo) VALUES (5,'Punto Centro','051111','Via Roma 1')")
        ' BICI01 stands at point 9, whose row is gone.
        Server("INSERT INTO NoleggioProdotti (Identificativo,Targa,Modello,NSerie,Colore,Descrizione,Immagine,IDPunto) VALUES ('BICI01','','','','','Bicicletta','',9),('BICI02','','','','','Bicicletta','',5)")
        ' The messages are read here, before either form opens, so the check at the end covers
        ' both loads.
        Messaggi()
        Ui(Sub() My.Forms.Principale.ProdottiPerNoleggioToolStripMenuItem.PerformClick())
        ' Row 1 is BICI02, at point 5. Column 8 must show its point's name even though row 0
        ' refers to point 9, which has no row.
        Assert.Equal("Punto Centro", Ui(Function() CStr(My.Forms.zNoleggioProdotti.DataGridView1.Item(8, 1).Value)))
        Ui(Sub() My.Forms.Principale.GestioneNoleggioToolStripMenuItem.PerformClick())
        Assert.Equal("Punto Centro", Ui(Function() CStr(My.Forms.zNoleggio.DataGridView2.Item(8, 1).Value)))
        Assert.DoesNotContain(Messaggi(), Function(x) x.StartsWith("Unexpected error"))
    End Sub

    ' Lista Fatture Ricevute (zVisualFatturaR) with invoice 1 stored without its supplier row: each
    ' error box (the list, a click on invoice 1, a print with no invoice chosen) leaves the
    ' connection free, so the list shows invoice 2 and a click on it opens it.
    <Fact>
    Public Sub zListaFattureRicevute_DopoUnErroreLaFatturaSeguenteSiApre()
        ' Received invoice 1 has no supplier row, while invoice 2 is complete. After each error
        ' box, from the list, from a click on invoice 1, and from printing with no invoice chosen,
        ' a click on invoice 2 must open it with no error.
        ModoServer()
        Dim oggi = Date.Today
        For n = 1 To 2
            ' The invoices get numbers 1 and 2 and NumeroRBis values 'F-1' and 'F-2'. The date
            ' values are joined into the SQL as plain numbers.
            Server("INSERT INTO FattureR (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione,NumeroRBis) VALUES (" & n & "," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Contanti',0,0,0,'','','F-" & n & "')")
            Dim id = Server("SELECT max(ID) FROM FattureR")
            ' Each invoice gets rates 0, 4, 10 and 22 in IvaFattureR.
            Server("INSERT INTO IvaFattureR (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id & ",0,4,10,22)")
            ' Each invoice has one line: 2 × 5 of 'Carta', with AliquotaIVA written as 0.22.
            Server("INSERT INTO ContenutoFatturaR (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & id & ",'Carta','PZ',2,5,0.22,0,'',5)")
            ' Only invoice 2 gets its ClienteFatturaR row, and that missing row is what makes
            ' invoice 1 fail.
            If n = 2 Then Server("INSERT INTO ClienteFatturaR (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & id & ",'Ingrosso Fatture Spa','','','','','','Bergamo','','','','','R')")
        Next
        ' clic makes column 0 of the given row current and then calls the MouseClick handler as a
        ' left click at 10,10.
        Dim clic = Sub(riga As Integer)
                       Dim f = My.Forms.zVisualFatturaR
                       f.DataGridView4.CurrentCell = f.DataGridView4.Rows(riga).Cells(0)
                       f.GetType().GetMethod("DataGridView4_MouseClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                           Invoke(f, {f.DataGridView4, New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0)})
                   End Sub
        ' NumPagine is set to 1 and NumeroRighe to 0 before the chosen PrintPage handler draws on
        ' an 850×1100 bitmap. The sender is the form's print document of the same name, and Using
        ' disposes the bitmap and the graphics.
        Dim stampa = Sub(documento As String)
                         Dim f = My.Forms.zVisualFatturaR
                         Dim t = f.GetType()
                         t.GetField("NumPagine", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(f, 1)
                         t.GetField("NumeroRighe", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(f, 0)
                         Using b As New Drawing.Bitmap(850, 1100), g = Drawing.Graphics.FromImage(b)
                             t.GetMethod(documento & "_PrintPage", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                                 Invoke(f, {t.GetProperty(documento, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).GetValue(f), New Drawing.Printing.PrintPageEventArgs(g, New Drawing.Rectangle(0, 0, 850, 1100), New Drawing.Rectangle(0, 0, 850, 1100), Nothing)})
                         End Using
                     End Sub
        ' After an error box, a click on invoice 2 opens it with no error.
        Dim apreLaSeconda = Sub(passo As String)
                                ' Each step must first have produced an "Unexpected error"
                                ' message. A click on row 0 must then give none, and the label
                                ' passo tells which step failed.
                                Assert.True(Messaggi().Any(Function(m) m.StartsWith("Unexpected error")), passo & ": nessun errore")
                                Ui(Sub() clic(0))
                                Dim dopo = Messaggi()
                                Assert.False(dopo.Any(Function(m) m.StartsWith("Unexpected error")), passo & ": " & String.Join(" | ", dopo))
                                ' After the click, TextBox24 must show F-2 and the first line's
                                ' column 3 must show Carta.
                                Assert.Equal("F-2 Carta", Ui(Function() My.Forms.zVisualFatturaR.TextBox24.Text & " " & CStr(My.Forms.zVisualFatturaR.DataGridView1.Rows(0).Cells(3).Value)))
                            End Sub
        Messaggi()
        ' When the list opens, the row for invoice 2 sits above invoice 1.
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem19.PerformClick())
        ' Invoice 2 is listed whole before invoice 1 stops the list.
        Assert.Equal("2 Ingrosso Fatture Spa", Ui(Function() CStr(My.Forms.zVisualFatturaR.DataGridView4.Rows(0).Cells(4).Value) & " " & CStr(My.Forms.zVisualFatturaR.DataGridView4.Rows(0).Cells(5).Value)))
        apreLaSeconda("lista")
        ' Row 1 is invoice 1, which has no supplier row.
        Ui(Sub() clic(1))
        apreLaSeconda("fattura 1")
        Ui(Sub() My.Forms.zVisualFatturaR.Close())
        ' The form is reopened for each print document, so printing runs with no invoice clicked.
        For Each d In {"PrintDocument1", "PrintDocument2"}
            Dim documento = d
            Ui(Sub() My.Forms.Principale.ToolStripMenuItem19.PerformClick())
            ' Earlier messages are read before printing, so the error that apreLaSeconda then
            ' looks for comes from this print.
            Messaggi()
            Ui(Sub() stampa(documento))
            apreLaSeconda(documento)
            Ui(Sub() My.Forms.zVisualFatturaR.Close())
        Next
    End Sub

End Class
