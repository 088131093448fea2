' Drives the invoice forms end to end through the main window's menu items: issuing, modifying,
' deleting and listing issued and received invoices, against the local store and, after
' AvviaServer, against the server, where the same menu items open the z-prefixed forms. Each test
' first reseeds the tables it reads, with Archivi locally or with Server inserts, and builds
' stored invoices directly with Fattura and FatturaR when it needs one. It then works the form's
' controls and compares grids and stored rows with totals worked out by hand. Messaggi is called
' and its result dropped before most actions, so the checks after an action see only that action's
' messages. Risposte queues the answers to confirmation boxes before the click that raises them.
Imports System.Globalization
Imports System.Reflection

''' <summary>Invoices issued and received: issue, modify, delete and list, with VAT totals and numbering.</summary>
Public Class FattureTest

    ' The company data, units, payments, two customers and a supplier that the invoice forms read;
    ' the invoice tables start empty.
    Private Shared Sub Archivi()
        ' Each test opens its forms anew, so that their Load fills them from these rows.
        Ui(Sub()
               ' ToList copies the forms first, because closing a form removes it from
               ' Application.OpenForms and changing that collection while For Each walks it would
               ' throw. Only names containing "Fattura" match, so forms such as FatturePR12 stay
               ' open and have to be closed by the test that opened them. Principale is kept
               ' because every test reaches the forms through its menu items.
               For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Name.Contains("Fattura") AndAlso x.Name <> "Principale").ToList()
                   f.Close()
               Next
           End Sub)
        ' Both the issued and the received invoice tables are emptied, with Table01, Table03 and
        ' the shop's own data, so that numbering starts again at 1 and each query keyed on an ID
        ' finds only rows this test made.
        For Each t In {"Fatture", "ContenutoFattura", "ClienteFattura", "IntestazioneFattura", "IvaFatture", "Table01", "Table03",
                       "FattureR", "ContenutoFatturaR", "ClienteFatturaR", "IntestazioneFatturaR", "IvaFattureR", "DatiFatture"}
            Esegui("DELETE FROM " & t)
        Next
        ' Only the protocol rows of received invoices are removed, and other rows in Protocollo
        ' are left as they are. FatturaR adds one such row per invoice.
        Esegui("DELETE FROM Protocollo WHERE Provenienza='FattureRicevute'")
        ' The shop's data is a single row with ID 1. Its VAT number 01234567890 is the one that
        ' appears in the electronic invoice file name IT_01234567890_00001.xml checked further
        ' down.
        Esegui("INSERT INTO DatiFatture (ID,Nome,Via,N,CAP,Citta,Stato,Piva,CF) VALUES (1,'Negozio Prova Srl','Via Roma','10','00100','Roma (RM)','Italia','01234567890','01234567890')")
        For Each m In {"PZ", "KG"}
            ' Each unit is inserted only when it is missing, so repeated runs leave one PZ and one
            ' KG row. The tests pick these names in the unit list and in RigaDocumento.
            Esegui("INSERT INTO Misura (Nome) SELECT '" & m & "' WHERE NOT EXISTS (SELECT 1 FROM Misura WHERE Nome='" & m & "')")
        Next
        ' Same insert-if-missing rule for the payment Contanti. The issue test chooses it in
        ' ComboBox4 to get past the refusal.
        Esegui("INSERT INTO Pagamento (Nome) SELECT 'Contanti' WHERE NOT EXISTS (SELECT 1 FROM Pagamento WHERE Nome='Contanti')")
        ' Deleting by surname before inserting keeps exactly two test customers, Primo and
        ' Secondo. No customer Terzo is ever inserted, and the tests about a customer no longer in
        ' the archive rely on that.
        Esegui("DELETE FROM Anagrafica WHERE Cognome='Fatturato'")
        ' The combo entries used later, "Fatturato Primo" and "Fatturato Secondo", are surname
        ' then name. Secondo's Torino address, Corso Francia 12, is what ModificaFattura expects
        ' to find copied into ClienteFattura.
        Esegui("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,ResCitta,ResVia,ResN,ResCap) VALUES ('','Fatturato','Primo','Milano','Via Milano','5','20100'),('','Fatturato','Secondo','Torino','Corso Francia','12','10100')")
        ' The supplier is deleted and then added, so exactly one row carries this name.
        ' ModificaFatturaRicevuta_FornitoreNonPiuInArchivio deletes it again after building its
        ' invoice.
        Esegui("DELETE FROM Fornitori WHERE RagioneSociale='Ingrosso Fatture Spa'")
        Esegui("INSERT INTO Fornitori (RagioneSociale,Cognome,Nome,ResCitta,Piva) VALUES ('Ingrosso Fatture Spa','','','Bergamo','09876543210')")
    End Sub

    ' An issued invoice of this year stored as InsFattura stores it: number n, customer (with VAT
    ' number and fiscal code when given), lines (qty, description, price, VAT %).
    Private Shared Function Fattura(n As Integer, cognome As String, nome As String, righe As Object()(), Optional piva As String = "", Optional cf As String = "") As Long
        ' Date.Today is read once so that day, month, year and the DataPag text all describe the
        ' same date, even if a run crosses midnight.
        Dim oggi = Date.Today
        ' Pagata is 'NO' and DataPag is today at midnight, written as yyyy-MM-dd text. Tests that
        ' need an invoice without a payment date set DataPag to NULL afterwards. Numerazione is a
        ' single space, not an empty string.
        Esegui("INSERT INTO Fatture (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione,Pagata,DataPag) VALUES (" & n & "," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Contanti',0,0,0,'',' ','NO','" & oggi.ToString("yyyy-MM-dd") & " 00:00:00')")
        ' The new ID is read back as max(ID). That is the row just inserted only while IDs grow
        ' and no other insert runs in between, and every child row below is keyed on it.
        Dim id = CLng(Valore("SELECT max(ID) FROM Fatture"))
        Esegui("INSERT INTO IntestazioneFattura (Fattura,Nome) VALUES (" & id & ",'Negozio Prova Srl')")
        ' Rates 0, 4, 10 and 22 fill slots IVA1 to IVA4. The forms' VAT summary follows this
        ' order, so DataGridView2 row 2 is the 10% rate and row 3 the 22% rate, and changing IVA4
        ' changes what row 3 shows.
        Esegui("INSERT INTO IvaFatture (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id & ",0,4,10,22)")
        Esegui("INSERT INTO ClienteFattura (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Intestazione) VALUES (" & id & ",'','" & cognome & "','" & nome & "','Via Milano','5','20100','Milano','" & piva & "','" & cf & "','CN')")
        ' Table01 keys on the ID as text, since CampoA1 is quoted.
        ' CancellaFattura_TogliFatturaERighe checks that this row goes away with the invoice.
        Esegui("INSERT INTO Table01 (CampoA1,CampoA2) VALUES ('" & id & "','')")
        ' Each line is an array {quantity, description, unit price, VAT percent}. Sconto is always
        ' written as 0 here, and Prez3 repeats the unit price.
        For Each r In righe
            ' Inv writes numbers with a dot whatever the current culture, so 12.35 does not turn
            ' into 12,35 and split the VALUES list. r(3) / 100 stores the percent as a fraction,
            ' so 22 becomes 0.22 and 4 becomes 0.04.
            Esegui("INSERT INTO ContenutoFattura (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & id & ",'" & r(1) & "','PZ'," & Inv(r(0)) & "," & Inv(r(2)) & "," & Inv(r(3) / 100) & ",0,''," & Inv(r(2)) & ")")
        Next
        Return id
    End Function

    ''' <summary>
    ''' Returns the invariant-culture text of a number for use as a SQL literal. For example, 4.5
    ''' gives "4.5" even where the decimal separator is a comma.
    ''' </summary>
    Private Shared Function Inv(x As Object) As String
        Return Convert.ToString(x, CultureInfo.InvariantCulture)
    End Function

    ' Chooses year, month and number in the pickers of a modify/delete form (ComboBox1, 9, 7).
    Private Shared Sub Scegli(f As Form, anno As Integer, mese As Integer, numero As Integer)
        ' Setting the number picker (ComboBox7) is what loads an invoice:
        ' zModificaFattura_DopoUnErroreLaFatturaSeguenteSiCarica switches invoices by changing it
        ' alone. Year and month are set first so that the number refers to them.
        Voce(C(f, "ComboBox1"), anno)
        Voce(C(f, "ComboBox9"), mese)
        Voce(C(f, "ComboBox7"), numero)
    End Sub

    Private Shared Function Totale(f As Form) As Double
        ' The grand total sits in the second cell of DataGridView3's first row. It is rounded to
        ' two places because a sum of doubles such as 36,6 + 33 + 12,844 need not land exactly on
        ' 82.44, and the assertions compare exact values.
        Return Math.Round(CDbl(C(f, "DataGridView3").Rows(0).Cells(1).Value), 2)
    End Function

    <Fact>
    Public Sub EmettiFattura_RigheConIvaTotaleESalvataggio()
        Pronto()
        Archivi()
        ' ToolStripMenuItem12 opens the issue form: InsFattura in local mode, zInsFattura once
        ' AvviaServer has run.
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem12.PerformClick())
        ' The result is dropped so that messages raised while the form opens do not reach the
        ' checks below.
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.InsFattura
               ' The proposed number is 1 because Archivi emptied Fatture.
               ' NumerazioneFatture_MassimoDellAnnoPiuUno covers how the next number is found when
               ' invoices exist.
               Assert.Equal("1", f.TextBox1.Text)
               Voce(f.ComboBox1, "Fatturato Primo")
               ' RigaDocumento takes unit, quantity, description, price, VAT rate and discount, as
               ' text in the comma-decimal form the boxes expect. Each call adds one line to
               ' DataGridView1.
               RigaDocumento(f, "PZ", "3", "Cavo HDMI", "10", "22", "0,00")
               ' The discount 1,00 is an amount taken off the line, not a percent: (2 x 15,50 - 1)
               ' x 1,10 = 33,00.
               RigaDocumento(f, "PZ", "2", "Tastiera", "15,50", "10", "1,00")
               RigaDocumento(f, "KG", "1", "Libro", "12,35", "4", "0,00")
           End Sub)
        ' 3 x 10 + 22% = 36,60; (31 - 1) + 10% = 33,00; 12,35 + 4% = 12,844 -> 12,84.
        Assert.Equal({36.6, 33.0, 12.84}, Ui(Function() My.Forms.InsFattura.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CDbl(r.Cells(8).Value)).ToArray()))
        ' The total is the sum of the rounded line amounts: 36,60 + 33,00 + 12,84 = 82,44.
        Assert.Equal(82.44, Ui(Function() Totale(My.Forms.InsFattura)))
        Assert.Equal(1.0, Ui(Function() CDbl(My.Forms.InsFattura.DataGridView3.Rows(0).Cells(0).Value)))
        ' Summary by rate: taxable and total of the 10% and 22% rows.
        Assert.Equal({31.0, 33.0}, Ui(Function() {CDbl(My.Forms.InsFattura.DataGridView2.Rows(2).Cells(0).Value), CDbl(My.Forms.InsFattura.DataGridView2.Rows(2).Cells(3).Value)}))
        ' Row 3 is the 22% rate: taxable 30 = 3 x 10, total 36,60. In row 2 the taxable 31 is 2 x
        ' 15,50 before the 1,00 discount, while the total 33,00 is after it.
        Assert.Equal({30.0, 36.6}, Ui(Function() {CDbl(My.Forms.InsFattura.DataGridView2.Rows(3).Cells(0).Value), CDbl(My.Forms.InsFattura.DataGridView2.Rows(3).Cells(3).Value)}))

        ' Without a payment the invoice is refused.
        Ui(Sub() My.Forms.InsFattura.Button2.PerformClick())
        ' Customer and lines are already set, so the only thing missing at this click is the
        ' payment in ComboBox4.
        Assert.Contains("Dati insufficienti per emettere la Fattura!!!", Messaggi())
        ' A refused invoice writes nothing to Fatture.
        Assert.Equal(0L, Valore("SELECT count(*) FROM Fatture"))

        ' Archivi does not empty Operazioni. The log rows for invoice 1 are therefore counted
        ' before the save, and the check afterwards expects exactly one more.
        Dim operazioni = CLng(Valore("SELECT count(*) FROM Operazioni WHERE Testo LIKE 'Emessa la Fattura N°1 del %'"))
        Ui(Sub()
               Voce(My.Forms.InsFattura.ComboBox4, "Contanti")
               My.Forms.InsFattura.Button2.PerformClick()
           End Sub)
        ' The messages are read once and kept, because both the Contains and the DoesNotContain
        ' checks need the same list.
        Dim emessa = Messaggi()
        Assert.Contains("Fattura emessa", emessa)
        ' The customer chosen from the list is still on file: no warning that it was removed.
        Assert.DoesNotContain(emessa, Function(m) m.StartsWith("I Dati del Cliente"))
        ' The invoice is found by number 1 and the current year. NotNull fails the test if no such
        ' invoice was stored.
        Dim id = Valore("SELECT ID FROM Fatture WHERE Numero=1 AND Anno=" & Date.Today.Year)
        Assert.NotNull(id)
        Assert.Equal("Contanti", Valore("SELECT Pagamento FROM Fatture WHERE ID=" & id))
        Assert.Equal(3L, Valore("SELECT count(*) FROM ContenutoFattura WHERE Fattura=" & id))
        ' Rates are stored as fractions (10% as 0.1) and discounts as amounts (1,00 as 1.0).
        Assert.Equal(0.1, Valore("SELECT AliquotaIVA FROM ContenutoFattura WHERE Descrizione='Tastiera'"))
        Assert.Equal(1.0, Valore("SELECT Sconto FROM ContenutoFattura WHERE Descrizione='Tastiera'"))
        Assert.Equal("Fatturato", Valore("SELECT Cognome FROM ClienteFattura WHERE Fattura=" & id))
        Assert.Equal("Negozio Prova Srl", Valore("SELECT Nome FROM IntestazioneFattura WHERE Fattura=" & id))
        ' IvaFatture receives the form's four rates, and IVA4, the last slot, is 22.
        Assert.Equal(22L, Valore("SELECT IVA4 FROM IvaFatture WHERE IDFattura=" & id))
        ' The Table01 row for the new invoice is keyed on its ID written as text.
        Assert.Equal(1L, Valore("SELECT count(*) FROM Table01 WHERE CampoA1='" & id & "'"))
        Assert.Equal(operazioni + 1, Valore("SELECT count(*) FROM Operazioni WHERE Testo LIKE 'Emessa la Fattura N°1 del %'"))
        ' The form is emptied and proposes the next number.
        Assert.Equal("2", Ui(Function() My.Forms.InsFattura.TextBox1.Text))
        ' The lines grid is empty again after the save, so the next invoice starts from nothing.
        Assert.Equal(0, Ui(Function() My.Forms.InsFattura.DataGridView1.Rows.Count))
    End Sub

    ' Emetti Fattura: a line with a discount below 1, changed with "Modifica Riga" (Button10), then
    ' changed again with a discount that is no number; a line added with such a discount, and one
    ' whose discount is above its unit price but within price x quantity.
    <Fact>
    Public Sub EmettiFattura_ScontoSottoUnoEModificaRigaConScontoNonNumerico()
        Pronto()
        Archivi()
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem12.PerformClick())
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.InsFattura
               ' riga selects the first line and calls the form's private DataGridView1_CellClick
               ' through reflection, as a user click would. This brings the line's values back
               ' into the edit boxes that Button10 applies. If the handler is renamed, GetMethod
               ' returns Nothing and Invoke fails with a NullReferenceException.
               Dim riga = Sub()
                              f.DataGridView1.CurrentCell = f.DataGridView1.Rows(0).Cells(0)
                              f.GetType().GetMethod("DataGridView1_CellClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, {f.DataGridView1, New DataGridViewCellEventArgs(0, 0)})
                          End Sub
               Voce(f.ComboBox1, "Fatturato Primo")
               ' A discount of 0,5 is below one: it must come off the line total once, not off
               ' each unit.
               RigaDocumento(f, "PZ", "3", "Cavo HDMI", "10", "22", "0,5")
               ' (30 - 0,50) + 22% = 35,99.
               Assert.Equal(35.99, Totale(f))
               ' Only the quantity changes. Price 10, rate 22 and discount 0,50 stay as the
               ' selected line had them.
               riga()
               f.TextBox10.Text = "4"
               f.Button10.PerformClick()
               ' (40 - 0,50) + 22% = 48,19.
               Assert.Equal(48.19, Math.Round(CDbl(f.DataGridView1.Rows(0).Cells(8).Value), 2))
               Assert.Equal(48.19, Totale(f))
               ' The change must raise no message at all.
               Assert.Empty(Messaggi())
               riga()
               f.TextBox10.Text = "5"
               ' A lone "," is no number, so Modifica Riga ends in the "Unexpected error" box. The
               ' checks after it make sure the line and totals were not half-changed.
               f.TextBox14.Text = ","
               f.Button10.PerformClick()
               Assert.Contains(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
               ' The line and the totals stay as they were.
               Assert.Equal(4.0, CDbl(f.DataGridView1.Rows(0).Cells(1).Value))
               Assert.Equal(48.19, Totale(f))
               ' The 22% row of the summary (row 3, total in cell 3) also keeps 48,19.
               Assert.Equal(48.19, Math.Round(CDbl(f.DataGridView2.Rows(3).Cells(3).Value), 2))
               ' A new line whose discount is no number is not added.
               RigaDocumento(f, "PZ", "1", "Mouse", "8", "22", ",")
               Assert.Contains(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
               ' Still one line: the Mouse line was refused.
               Assert.Equal(1, f.DataGridView1.Rows.Count)
               Assert.Equal(48.19, Totale(f))
               ' A discount above the unit price but within price x quantity, the rate chosen last.
               Voce(f.ComboBox3, "10")
               ' TextBox10 is the quantity, TextBox12 the unit price and TextBox14 the discount. A
               ' discount of 5 exceeds the price 2 but not 3 x 2 = 6.
               f.TextBox10.Text = "3"
               f.TextBox12.Text = "2"
               f.TextBox14.Text = "5"
               ' The rate is chosen again after the other boxes are filled. Button5 has to be
               ' enabled by that last change as well.
               Voce(f.ComboBox3, "22")
               Assert.True(f.Button5.Enabled, "Inserisci Riga disabilitato con uno sconto entro prezzo x quantità")
               f.Button5.PerformClick()
               ' (6 - 5) + 22% = 1,22.
               Assert.Equal(49.41, Totale(f))
               ' A price with decimals and a discount typed as a whole 0: (2,50 + 22%) x 2 = 6,10.
               RigaDocumento(f, "PZ", "2", "Penna", "2,50", "22", "0")
               Assert.Empty(Messaggi())
               ' Row 2 is Penna, after Cavo and the 3 x 2 line: 2,50 x 1,22 = 3,05, times 2 =
               ' 6,10.
               Assert.Equal(6.1, CDbl(f.DataGridView1.Rows(2).Cells(8).Value))
               ' The same changed with "Modifica Riga": (10,50 + 22%) x 4 = 51,24.
               riga()
               ' Row 0 is the Cavo line, now at quantity 4. The new price 10,50 with discount 0
               ' gives 10,50 x 1,22 x 4 = 51,24.
               f.TextBox12.Text = "10,50"
               f.TextBox14.Text = "0"
               f.Button10.PerformClick()
               Assert.Empty(Messaggi())
               Assert.Equal(51.24, Math.Round(CDbl(f.DataGridView1.Rows(0).Cells(8).Value), 2))
               ' An emptied discount field leaves the percentage button (Button9) off.
               f.TextBox14.Text = "5"
               Assert.True(f.Button9.Enabled)
               ' Emptying the discount turns Button9 off again, so the button follows the box's
               ' text as it changes.
               f.TextBox14.Text = ""
               Assert.False(f.Button9.Enabled)
               ' A 90% discount on 10 x 1 at 22%: 9 plus VAT stays within 10 plus VAT.
               f.TextBox11.Text = "Scontata"
               Voce(f.ComboBox2, "PZ")
               f.TextBox10.Text = "1"
               f.TextBox12.Text = "10"
               Voce(f.ComboBox3, "22")
               ' 90 is typed as a percent. Button9 turns it into an amount, 10 x 1 x 90% = 9,
               ' which the next check reads back from the same box.
               f.TextBox14.Text = "90"
               f.Button9.PerformClick()
               Assert.Equal(9.0, CDbl(f.TextBox14.Text))
               ' The amount 9 is below 10 x 1, so the line can still be inserted.
               Assert.True(f.Button5.Enabled, "Inserisci Riga disabilitato con uno sconto del 90%")
           End Sub)
    End Sub

    <Fact>
    Public Sub NumerazioneFatture_MassimoDellAnnoPiuUno()
        Pronto()
        Archivi()
        ' Invoices 1 and 3 of this year: the next number is the highest plus one, 4, not the count
        ' plus one, 3.
        Fattura(1, "Fatturato", "Primo", {New Object() {1, "A", 10, 22}})
        Fattura(3, "Fatturato", "Primo", {New Object() {1, "B", 10, 22}})
        ' An invoice of last year with a higher number does not count.
        Esegui("INSERT INTO Fatture (Numero,Giorno,Mese,Anno,Pagamento,Numerazione) VALUES (9,1,1," & Date.Today.Year - 1 & ",'Contanti',' ')")
        ' Invoice 9 of last year would give 10 if years were mixed. The expected 4 shows that only
        ' this year's invoices count.
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem12.PerformClick())
        Assert.Equal("4", Ui(Function() My.Forms.InsFattura.TextBox1.Text))
    End Sub

    ' Server mode: an invoice for a customer on file is stored without the warning that the
    ' customer was removed, its lines and note keyed on its own ID.
    <Fact>
    Public Sub zEmettiFattura_ClienteInArchivioESalvataggio()
        Pronto()
        ' Server mode. The server tables are seeded with Server inserts instead of Archivi: the
        ' shop, one customer, the unit PZ and the payment Contanti.
        AvviaServer()
        Server("INSERT INTO DatiFatture (ID,Nome,Via,N,CAP,Citta,Stato,Piva,CF) VALUES (1,'Negozio Prova Srl','Via Roma','10','00100','Roma (RM)','Italia','01234567890','01234567890')")
        Server("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,ResCitta) VALUES ('','Fatturato','Primo','Milano')")
        Server("INSERT INTO Misura (Nome) VALUES ('PZ')")
        Server("INSERT INTO Pagamento (Nome) VALUES ('Contanti')")
        ' The same menu item now opens zInsFattura, which the lambda below drives.
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem12.PerformClick())
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.zInsFattura
               Voce(f.ComboBox1, "Fatturato Primo")
               RigaDocumento(f, "PZ", "3", "Cavo HDMI", "10", "22", "0,00")
               Voce(f.ComboBox4, "Contanti")
               f.Button2.PerformClick()
           End Sub)
        Dim emessa = Messaggi()
        Assert.Contains("Fattura emessa", emessa)
        ' Messages are checked as in the local issue test: the customer chosen from the list is on
        ' file.
        Assert.DoesNotContain(emessa, Function(m) m.StartsWith("I Dati del Cliente"))
        Dim id = Server("SELECT ID FROM Fatture WHERE Numero=1")
        ' The line and the Table01 row must be keyed on the issued invoice's own ID. The server's
        ' count is converted with CLng before it is compared with a Long.
        Assert.Equal(1L, CLng(Server("SELECT count(*) FROM ContenutoFattura WHERE Fattura=" & id)))
        Assert.Equal(1L, CLng(Server("SELECT count(*) FROM Table01 WHERE CampoA1='" & id & "'")))
    End Sub

    <Fact>
    Public Sub ModificaFattura_RigheECliente()
        Pronto()
        Archivi()
        ' Two lines worth 36,60 and 12,844. Their rounded sum, 49,44, is the total expected once
        ' the form has loaded the invoice.
        Dim id = Fattura(1, "Fatturato", "Primo", {New Object() {3, "Cavo HDMI", 10, 22}, New Object() {1, "Libro", 12.35, 4}})
        ' Unpaid with no payment date, as FatturePR12's save issues it.
        Esegui("UPDATE Fatture SET Pagata='NO',DataPag=NULL WHERE ID=" & id)
        ' ToolStripMenuItem13 opens ModFattura in local mode and zModFattura in server mode.
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem13.PerformClick())
        Messaggi()
        ' Choosing this year's month and number 1 loads the invoice, and loading it must raise no
        ' message.
        Ui(Sub() Scegli(My.Forms.ModFattura, Date.Today.Year, Date.Today.Month, 1))
        Assert.Empty(Messaggi())
        Assert.Equal(2, Ui(Function() My.Forms.ModFattura.DataGridView1.Rows.Count))
        Assert.Equal(49.44, Ui(Function() Totale(My.Forms.ModFattura)))
        ' The stored surname and name are matched to the archive entry "Fatturato Primo" in
        ' ComboBox8.
        Assert.Equal("Fatturato Primo", Ui(Function() My.Forms.ModFattura.ComboBox8.SelectedItem))
        Ui(Sub()
               Dim f = My.Forms.ModFattura
               ' Mouse at 4 x 8 = 32, plus 22%, is 39,04, which raises the total to 49,44 + 39,04
               ' = 88,48.
               RigaDocumento(f, "PZ", "4", "Mouse", "8", "22", "0,00")
               Voce(f.ComboBox8, "Fatturato Secondo")
           End Sub)
        Assert.Equal(88.48, Ui(Function() Totale(My.Forms.ModFattura)))
        Messaggi()
        ' Button6 saves the modified invoice.
        Ui(Sub() My.Forms.ModFattura.Button6.PerformClick())
        Assert.Contains("Fattura modificata", Messaggi())
        Assert.Equal(3L, Valore("SELECT count(*) FROM ContenutoFattura WHERE Fattura=" & id))
        ' The new line is stored as quantity and unit price, so their product is 4 x 8 = 32.
        Assert.Equal(32.0, CDbl(Valore("SELECT Quantità*PrezzoUni FROM ContenutoFattura WHERE Fattura=" & id & " AND Descrizione='Mouse'")))
        ' Changing the customer in ComboBox8 rewrites ClienteFattura from Secondo's archive row,
        ' his city included.
        Assert.Equal("Secondo", Valore("SELECT Nome FROM ClienteFattura WHERE Fattura=" & id))
        Assert.Equal("Torino", Valore("SELECT Città FROM ClienteFattura WHERE Fattura=" & id))
        ' The invoice keeps its own year after the save.
        Assert.Equal(CLng(Date.Today.Year), Valore("SELECT Anno FROM Fatture WHERE ID=" & id))
        ' With "Copia intestazione" the customer chosen in the list is copied from the archive,
        ' surname and name each in its own column.
        Ui(Sub()
               ' The invoice is chosen again before the second save. Then the customer is set and
               ' CheckBox2 ticked.
               Scegli(My.Forms.ModFattura, Date.Today.Year, Date.Today.Month, 1)
               Voce(My.Forms.ModFattura.ComboBox8, "Fatturato Secondo")
               My.Forms.ModFattura.CheckBox2.Checked = True
               My.Forms.ModFattura.Button6.PerformClick()
           End Sub)
        ' Exactly one message: copying the heading raises no extra warning.
        Assert.Equal({"Fattura modificata"}, Messaggi().ToArray())
        ' Via and N come from Secondo's archive address, Corso Francia 12.
        Assert.Equal("Fatturato Secondo Corso Francia 12 Torino", Valore("SELECT Cognome || ' ' || Nome || ' ' || Via || ' ' || N || ' ' || Città FROM ClienteFattura WHERE Fattura=" & id))
    End Sub

    ' Modifica Fattura on an invoice whose customer is no longer in the archive: it is saved with
    ' the customer shown.
    <Fact>
    Public Sub ModificaFattura_ClienteNonPiuInArchivio()
        Pronto()
        Archivi()
        ' Terzo is not among the customers Archivi inserts, so this invoice's customer cannot be
        ' found in the archive list.
        Dim id = Fattura(1, "Fatturato", "Terzo", {New Object() {1, "Libro", 10, 22}})
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem13.PerformClick())
        Ui(Sub() Scegli(My.Forms.ModFattura, Date.Today.Year, Date.Today.Month, 1))
        Messaggi()
        ' The invoice is saved with nothing changed. What matters is that the stored customer
        ' stays Terzo of Milano and that no error appears.
        Ui(Sub() My.Forms.ModFattura.Button6.PerformClick())
        Dim m = Messaggi()
        Assert.DoesNotContain(m, Function(x) x.StartsWith("Unexpected error"))
        Assert.Contains("Fattura modificata", m)
        Assert.Equal("Fatturato Terzo Milano", Valore("SELECT Cognome || ' ' || Nome || ' ' || Città FROM ClienteFattura WHERE Fattura=" & id))
    End Sub

    ' Modifica Fattura: a line with a discount below 1, one with a decimal price and no discount,
    ' a discount above the unit price but within price x quantity with the rate chosen last, and
    ' a save that fails on an empty amount box.
    <Fact>
    Public Sub ModificaFattura_ScontoSottoUnoPrezzoDecimaleEErroreNelSalvataggio()
        Pronto()
        Archivi()
        ' A Libro line of 10 at 22% already fills row 0, so the lines added below land on rows 1
        ' and 2.
        Fattura(1, "Fatturato", "Primo", {New Object() {1, "Libro", 10, 22}})
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem13.PerformClick())
        Ui(Sub() Scegli(My.Forms.ModFattura, Date.Today.Year, Date.Today.Month, 1))
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.ModFattura
               ' (30 - 0,50) + 22% = 35,99.
               RigaDocumento(f, "PZ", "3", "Cavo HDMI", "10", "22", "0,5")
               ' Row 1 is the Cavo line just added.
               Assert.Equal(35.99, Math.Round(CDbl(f.DataGridView1.Rows(1).Cells(8).Value), 2))
               ' (12,50 + 22%) x 2 = 30,50.
               RigaDocumento(f, "PZ", "2", "Mouse", "12,5", "22", "0")
               ' Row 2 is Mouse: a price of 12,5 and a discount typed as a whole 0.
               Assert.Equal(30.5, Math.Round(CDbl(f.DataGridView1.Rows(2).Cells(8).Value), 2))
               ' A line whose discount is no number is not added, and the totals stay.
               Dim prima = Totale(f)
               RigaDocumento(f, "PZ", "1", "Penna", "2", "22", ",")
               Assert.Contains(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
               ' Three lines remain: Libro, Cavo and Mouse.
               Assert.Equal(3, f.DataGridView1.Rows.Count)
               Assert.Equal(prima, Totale(f))
               ' As in the issue form, the rate is chosen once before and once after the other
               ' boxes.
               Voce(f.ComboBox3, "10")
               f.TextBox10.Text = "3"
               f.TextBox12.Text = "2"
               f.TextBox14.Text = "5"
               Voce(f.ComboBox3, "22")
               Assert.True(f.Button5.Enabled, "Inserisci Riga disabilitato con uno sconto entro prezzo x quantità")
           End Sub)
        ' Changing the rate in that order raised no message.
        Assert.Empty(Messaggi())
        Ui(Sub()
               ' TextBox15 is one of the amount boxes. Left empty, it makes the save fail with the
               ' "Unexpected error" box.
               My.Forms.ModFattura.TextBox15.Text = ""
               My.Forms.ModFattura.Button6.PerformClick()
           End Sub)
        Assert.Contains(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
    End Sub

    <Fact>
    Public Sub CancellaFattura_TogliFatturaERighe()
        Pronto()
        Archivi()
        ' Invoice 1 is for Secondo, 2 x 5 at 10%: 10 x 1,10 = 11,00, the total checked once it is
        ' chosen. Invoice 2 shows that the delete removes only the invoice chosen.
        Dim id = Fattura(1, "Fatturato", "Secondo", {New Object() {2, "B", 5, 10}})
        Fattura(2, "Fatturato", "Primo", {New Object() {1, "A", 10, 22}})
        ' Pagata NO and no DataPag, as FatturePR12's save issues it.
        Esegui("UPDATE Fatture SET DataPag=NULL WHERE ID=" & id)
        ' The invoice's own rates (IvaFatture) head the VAT summary.
        Esegui("UPDATE IvaFatture SET IVA4=21 WHERE IDFattura=" & id)
        ' ToolStripMenuItem14 opens DelFattura in local mode and zDelFattura in server mode.
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem14.PerformClick())
        Messaggi()
        ' The month's first invoice, which choosing the month shows.
        Ui(Sub() Scegli(My.Forms.DelFattura, Date.Today.Year, Date.Today.Month, 1))
        Assert.Equal(11.0, Ui(Function() Totale(My.Forms.DelFattura)))
        Assert.Equal("Fatturato Secondo", Ui(Function() My.Forms.DelFattura.ComboBox8.SelectedItem))
        ' Row 3, the fourth rate slot, shows 21% from this invoice's IvaFatture, not the 22 that
        ' Fattura wrote.
        Assert.Equal("21%", Ui(Function() My.Forms.DelFattura.DataGridView2.Rows(3).Cells(1).Value))
        Assert.DoesNotContain(Messaggi(), Function(m) m.Contains("Unexpected error"))
        ' Risposte is called before the click, so the answer Yes is waiting when Button6 opens its
        ' confirmation box.
        Risposte(MsgBoxResult.Yes)
        Ui(Sub() My.Forms.DelFattura.Button6.PerformClick())
        ' The confirmation text names both the number and the year of the invoice.
        Assert.Contains("Eliminare la Fattura N°1 dell'anno " & Date.Today.Year & " ?", Messaggi())
        Assert.Equal(0L, Valore("SELECT count(*) FROM Fatture WHERE ID=" & id))
        Assert.Equal(0L, Valore("SELECT count(*) FROM ContenutoFattura WHERE Fattura=" & id))
        Assert.Equal(0L, Valore("SELECT count(*) FROM Table01 WHERE CampoA1='" & id & "'"))
        ' Only invoice 2 is left.
        Assert.Equal(1L, Valore("SELECT count(*) FROM Fatture"))
    End Sub

    <Fact>
    Public Sub CancellaFattura_CampiDellaRigaEDegliSconti()
        Pronto()
        Archivi()
        ' No invoice is chosen here: the boxes are tried on the form as it opens.
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem14.PerformClick())
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.DelFattura
               ' A click on a discount box empties its own "0,00", not the price's.
               f.GetType().GetMethod("TextBox15_MouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).
                   Invoke(f, {f.TextBox15, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
               ' The handler is invoked directly with a left click at 5,5, and only the clicked
               ' box is emptied.
               Assert.Equal("", f.TextBox15.Text)
               Assert.Equal("0,00", f.TextBox12.Text)
               ' 3 x 10 less 15, the rate chosen last: the line can be added.
               f.TextBox11.Text = "Cavo"
               Voce(f.ComboBox2, "PZ")
               f.TextBox10.Text = "3"
               f.TextBox12.Text = "10"
               f.TextBox14.Text = "15"
               ' Items(2) is the third entry of the rate list, taken by position and not by its
               ' text.
               Voce(f.ComboBox3, f.ComboBox3.Items(2))
               Assert.True(f.Button5.Enabled)
               ' A quantity that is only a comma leaves no half-filled line behind.
               f.TextBox14.Text = "0"
               f.TextBox10.Text = ","
               f.Button5.PerformClick()
               ' No row at all: the failed insert leaves nothing behind in the grid.
               Assert.Equal(0, f.DataGridView1.Rows.Count)
           End Sub)
        ' The error message is read after the lambda has run.
        Assert.Contains(Messaggi(), Function(m) m.Contains("Unexpected error"))
    End Sub

    <Fact>
    Public Sub zCancellaFattura_CampiDellaRigaEDegliSconti()
        Pronto()
        ' The same checks on zDelFattura. Only PZ is seeded on the server, so that the unit list
        ' has the entry Voce picks.
        AvviaServer()
        Server("INSERT INTO Misura (Nome) VALUES ('PZ')")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem14.PerformClick())
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.zDelFattura
               f.GetType().GetMethod("TextBox15_MouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).
                   Invoke(f, {f.TextBox15, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
               Assert.Equal("", f.TextBox15.Text)
               Assert.Equal("0,00", f.TextBox12.Text)
               f.TextBox11.Text = "Cavo"
               Voce(f.ComboBox2, "PZ")
               f.TextBox10.Text = "3"
               f.TextBox12.Text = "10"
               f.TextBox14.Text = "15"
               Voce(f.ComboBox3, f.ComboBox3.Items(2))
               Assert.True(f.Button5.Enabled)
               f.TextBox14.Text = "0"
               f.TextBox10.Text = ","
               f.Button5.PerformClick()
               ' As in the local form, no half-filled line is left after the failed insert.
               Assert.Equal(0, f.DataGridView1.Rows.Count)
           End Sub)
        Assert.Contains(Messaggi(), Function(m) m.Contains("Unexpected error"))
    End Sub

    <Fact>
    Public Sub ListaFatture_MostraLaFatturaELaSalvaNelSuoAnno()
        Pronto()
        Archivi()
        ' An invoice of series B with the same number and year comes first and keeps its month.
        Dim serie = Fattura(1, "Fatturato", "Primo", {New Object() {1, "Libro", 12.35, 4}})
        ' Month Mod 12 + 1 is always another valid month: 5 gives 6, and 12 gives 1.
        Dim altroMese = Date.Today.Month Mod 12 + 1
        Esegui("UPDATE Fatture SET Numerazione='B', Mese=" & altroMese & " WHERE ID=" & serie)
        ' This is the invoice under test. It has a VAT number so that the saved customer row can
        ' be checked in full.
        Dim id = Fattura(1, "Fatturato", "Primo", {New Object() {3, "Cavo HDMI", 10, 22}, New Object() {1, "Libro", 12.35, 4}}, piva:="12345678901")
        ' A day other than today's and an article code, which the save keeps.
        Dim giorno = Date.Today.Day Mod 28 + 1
        ' Day Mod 28 + 1 stays between 1 and 28, valid in every month, and never equals today: 27
        ' gives 28, 28 gives 1, 31 gives 4.
        Esegui("UPDATE Fatture SET Giorno=" & giorno & " WHERE ID=" & id)
        Esegui("UPDATE ContenutoFattura SET CODICE='HD-1' WHERE Descrizione='Cavo HDMI' AND Fattura=" & id)
        ' ToolStripMenuItem15 opens VisualFattura in local mode and zVisualFattura in server mode.
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem15.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.VisualFattura
               ' The list holds one row here. The series B invoice, moved to another month, is not
               ' among the rows shown.
               Assert.Equal(1, f.DataGridView4.Rows.Count)
               f.DataGridView4.CurrentCell = f.DataGridView4.Rows(0).Cells(0)
               ' The private mouse-click handler of the list is invoked through reflection with
               ' the first row current, which loads that invoice.
               f.GetType().GetMethod("DataGridView4_MouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).
                   Invoke(f, {f.DataGridView4, New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0)})
           End Sub)
        ' Cell 3 of each line holds the description, in the order the lines were stored.
        Assert.Equal({"Cavo HDMI", "Libro"}, Ui(Function() My.Forms.VisualFattura.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(3).Value)).ToArray()))
        ' 36,60 + 12,844 rounds to 49,44.
        Assert.Equal(49.44, Ui(Function() Totale(My.Forms.VisualFattura)))
        ' Saving from the list keeps the invoice in its year and day, the customer shown in its
        ' columns, and each line with its rate, code and unit price.
        Messaggi()
        ' Button6 saves the invoice shown back into its stored rows.
        Ui(Sub() My.Forms.VisualFattura.Button6.PerformClick())
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Assert.Equal(CLng(Date.Today.Year), Valore("SELECT Anno FROM Fatture WHERE ID=" & id))
        Assert.Equal(CLng(Date.Today.Month), Valore("SELECT Mese FROM Fatture WHERE ID=" & id))
        Assert.Equal(CLng(giorno), Valore("SELECT Giorno FROM Fatture WHERE ID=" & id))
        ' Saving invoice 1 from the list leaves the series B invoice with the same number in its
        ' own month.
        Assert.Equal(CLng(altroMese), Valore("SELECT Mese FROM Fatture WHERE ID=" & serie))
        Assert.Equal("Fatturato Primo Via Milano 5 20100 Milano 12345678901", Valore("SELECT Cognome||' '||Nome||' '||Via||' '||N||' '||CAP||' '||Città||' '||Piva FROM ClienteFattura WHERE Fattura=" & id))
        ' Each column is read through the invariant culture so the rate reads 0.22 and the price
        ' 10 on any machine. CODICE keeps HD-1, and Prez3 keeps the unit price 10.
        Assert.Equal({"HD-1", "0.22", "10"}, {"CODICE", "AliquotaIVA", "Prez3"}.Select(Function(c) Convert.ToString(Valore("SELECT " & c & " FROM ContenutoFattura WHERE Descrizione='Cavo HDMI' AND Fattura=" & id), CultureInfo.InvariantCulture)).ToArray())
        Assert.Equal(0.04, Valore("SELECT AliquotaIVA FROM ContenutoFattura WHERE Descrizione='Libro' AND Fattura=" & id))
    End Sub

    ' A click on row riga of Lista Fatture's (or Lista Fatture Ricevute's) list (DataGridView4),
    ' which loads that invoice.
    Private Shared Sub ScegliNellaLista(f As Form, riga As Integer)
        ' The grid is looked up by name, so the same helper serves VisualFattura, zVisualFattura
        ' and zVisualFatturaR.
        Dim g As DataGridView = C(f, "DataGridView4")
        ' The chosen row is made current before the handler runs. The click position 10,10 only
        ' fills the event arguments.
        g.CurrentCell = g.Rows(riga).Cells(0)
        f.GetType().GetMethod("DataGridView4_MouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).
            Invoke(f, {g, New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0)})
    End Sub

    ' Server mode, Lista Fatture: the save keeps the invoice's day, the customer shown in its
    ' columns, and a line with its code, rate, and decimal price and discount.
    <Fact>
    Public Sub zListaFatture_SalvaClienteERighe()
        Pronto()
        AvviaServer()
        Server("INSERT INTO DatiFatture (ID,Nome,Via,N,CAP,Citta,Stato,Piva,CF) VALUES (1,'Negozio Prova Srl','Via Roma','10','00100','Roma (RM)','Italia','01234567890','01234567890')")
        Dim oggi = Date.Today
        ' Same day formula as in the local test: between 1 and 28 and never today's day.
        Dim giorno = oggi.Day Mod 28 + 1
        ' Server inserts into Fatture also give IPC 0 and MarchioCE 'NO', columns the local helper
        ' leaves out.
        Server("INSERT INTO Fatture (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione,IPC,MarchioCE) VALUES (1," & giorno & "," & oggi.Month & "," & oggi.Year & ",'Contanti',0,0,0,'',' ',0,'NO')")
        Dim id = Server("SELECT max(ID) FROM Fatture")
        Server("INSERT INTO IvaFatture (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id & ",0,4,10,22)")
        Server("INSERT INTO IntestazioneFattura (Fattura,Nome) VALUES (" & id & ",'Negozio Prova Srl')")
        Server("INSERT INTO ClienteFattura (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & id & ",'','Fatturato','Primo','Via Milano','5','20100','Milano','12345678901','','Italia','MI','CN')")
        ' Price 12.5 and discount 0.5 carry decimals, so the save has to write them back with
        ' their fractions.
        Server("INSERT INTO ContenutoFattura (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & id & ",'Cavo HDMI','PZ',3,12.5,0.22,0.5,'HD-1',12.5)")
        Server("INSERT INTO Table01 (CampoA1,CampoA2) VALUES ('" & id & "','')")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem15.PerformClick())
        Ui(Sub() ScegliNellaLista(My.Forms.zVisualFattura, 0))
        Messaggi()
        ' Button6 saves the invoice shown in zVisualFattura.
        Ui(Sub() My.Forms.zVisualFattura.Button6.PerformClick())
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Assert.Equal(CLng(giorno), CLng(Server("SELECT Giorno FROM Fatture WHERE ID=" & id)))
        Assert.Equal("Fatturato Primo Via Milano 5 20100 Milano 12345678901", Server("SELECT concat_ws(' ',Cognome,Nome,Via,N,CAP,Città,Piva) FROM ClienteFattura WHERE Fattura=" & id))
        ' The server prints decimal columns at their own scale: price and discount with two
        ' places, rate and Prez3 with four. The expected text therefore reads 12.50, 0.2200, 0.50
        ' and 12.5000.
        Assert.Equal("HD-1 12.50 0.2200 0.50 12.5000", Server("SELECT concat_ws(' ',CODICE,PrezzoUni,AliquotaIVA,Sconto,Prez3) FROM ContenutoFattura WHERE Fattura=" & id))
    End Sub

    Private Shared Sub SvuotaFattureElettroniche()
        ' Empties the document table and every electronic-invoice table the conversion writes. The
        ' test that follows then sees only its own rows, expects the first progressive as 00001
        ' and expects exactly two document rows.
        For Each t In {"DocFtPAPR12", "FattureElettronichePR12", "FattureElettronichePR12IntestazioneSalvaDT", "FattureElettronichePR12IntestazioneSalvaCP", "FattureElettronichePR12IntestazioneSalvaCC",
                       "FattureElettronichePR12CorpoSalvaDatiBeniServiziDL", "FattureElettronichePR12CorpoSalvaDatiPagamento"}
            Esegui("DELETE FROM " & t)
        Next
    End Sub

    ' Lista Fatture > "Fattura Elettronica" (Button2): each invoice shown, two of two customers with a
    ' fiscal code (the first with a VAT number), is built as FPR12 XML and saved in the
    ' electronic-invoice tables under a document row of its own (its number and year), which Fatture
    ' Elettroniche PR lists; the customer's name and surname go to their own columns.
    <Fact>
    Public Sub ListaFatture_FatturaElettronicaSalvata()
        Pronto()
        Archivi()
        ' Called after Archivi and before the invoices are built.
        SvuotaFattureElettroniche()
        ' Invoice 1 has a VAT number and a fiscal code, invoice 2 only a fiscal code. That empty
        ' VAT number shows up below as an empty IDCodiceCC.
        Fattura(1, "Fatturato", "Primo", {New Object() {3, "Cavo HDMI", 10, 22}, New Object() {1, "Libro", 12.35, 4}}, "01234567897", "FTTPRM80A01F205X")
        Fattura(2, "Fatturato", "Secondo", {New Object() {2, "Mouse", 8, 22}}, "", "FTTSCN81B02L219Y")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem15.PerformClick())
        Messaggi()
        ' The list shows the newest first: invoice 1 is the second row.
        Ui(Sub()
               ' Row 1 is invoice 1, the older one. Button2 builds its XML into TextBox172.
               ScegliNellaLista(My.Forms.VisualFattura, 1)
               My.Forms.VisualFattura.Button2.PerformClick()
           End Sub)
        Assert.Contains("<Descrizione>Libro</Descrizione>", Ui(Function() My.Forms.VisualFattura.TextBox172.Text))
        Ui(Sub()
               ' Then invoice 2 is converted and becomes the second document row.
               ScegliNellaLista(My.Forms.VisualFattura, 0)
               My.Forms.VisualFattura.Button2.PerformClick()
           End Sub)
        ' Neither conversion raised a message.
        Assert.Empty(Messaggi())
        Dim anno = Date.Today.Year
        ' group_concat over the rows ordered by ID gives "1|year,2|year": one document per
        ' invoice, in the order they were converted.
        Assert.Equal("1|" & anno & ",2|" & anno, Valore("SELECT group_concat(Numero||'|'||Anno) FROM (SELECT * FROM DocFtPAPR12 ORDER BY ID)"))
        Dim ft = Valore("SELECT ID FROM FattureElettronichePR12 WHERE Numero=1")
        ' The file name joins the shop's VAT number from DatiFatture with the progressive 00001,
        ' and DOC points to the document row of invoice 1.
        Assert.Equal("1|" & Valore("SELECT ID FROM DocFtPAPR12 WHERE Numero=1") & "|IT_01234567890_00001.xml", Valore("SELECT Numero||'|'||DOC||'|'||NomeFile FROM FattureElettronichePR12 WHERE ID=" & ft))
        ' Invoice 2's row points to its own document row, not to invoice 1's.
        Assert.Equal(Valore("SELECT ID FROM DocFtPAPR12 WHERE Numero=2"), Valore("SELECT DOC FROM FattureElettronichePR12 WHERE Numero=2"))
        Assert.Equal("00001", Valore("SELECT ProgressivoInvio FROM FattureElettronichePR12IntestazioneSalvaDT WHERE IDFattura=" & ft))
        ' The shop's name is the denomination, and Srl is stored as NO.
        Assert.Equal("Negozio Prova Srl|NO", Valore("SELECT DenominazioneCP||'|'||Srl FROM FattureElettronichePR12IntestazioneSalvaCP WHERE IDFattura=" & ft))
        ' Name and surname go into NomeCC and CognomeCC separately, while DenominazioneCC carries
        ' both as "surname name". The rows are joined in IDFattura order, invoice 1 first.
        Assert.Equal("Fatturato Primo|Primo|Fatturato|01234567897|FTTPRM80A01F205X,Fatturato Secondo|Secondo|Fatturato||FTTSCN81B02L219Y",
                     Valore("SELECT group_concat(DenominazioneCC||'|'||NomeCC||'|'||CognomeCC||'|'||IDCodiceCC||'|'||CodiceFiscaleCC) FROM (SELECT * FROM FattureElettronichePR12IntestazioneSalvaCC ORDER BY IDFattura)"))
        ' Line totals are stored as comma-decimal text: 3 x 10 x 1,22 = 36,60, and 12,35 x 1,04 =
        ' 12,844, shown as 12,84.
        Assert.Equal("Cavo HDMI|22|36,60,Libro|4|12,84",
                     Valore("SELECT group_concat(Descrizione||'|'||AliquotaIVA||'|'||PrezzoTotale) FROM (SELECT * FROM FattureElettronichePR12CorpoSalvaDatiBeniServiziDL WHERE IDFattura=" & ft & " ORDER BY ID)"))
        ' One payment row per converted invoice.
        Assert.Equal(1L, Valore("SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiPagamento WHERE IDFattura=" & ft))
        ' Fatture Elettroniche PR lists both documents by number and year.
        Ui(Sub() My.Forms.Principale.FattureElettronichePRToolStripMenuItem.PerformClick())
        ' Cells 1 and 2 hold number and year. The grid's placeholder for new rows is left out of
        ' the list.
        Assert.Equal({"1 " & anno, "2 " & anno}, Ui(Function() My.Forms.FatturePR12.DataGridView20.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) r.Cells(1).Value & " " & r.Cells(2).Value).ToArray()))
        ' Each loaded there (double click, Yes; Yes again to replace the one shown) has the fiscal
        ' regime of its list, "RF18 Altro", with no warning, the shop as a company and its lines in
        ' its body; both XML previews read RF18.
        Assert.Contains("<RegimeFiscale>RF18</RegimeFiscale>", Ui(Function() My.Forms.VisualFattura.TextBox172.Text))
        ' Principale's TextBox7 is saved here, set to "SI" for the loop and restored after it, so
        ' later tests find it as it was.
        Dim modulo = Ui(Function() My.Forms.Principale.TextBox7.Text)
        Ui(Sub() My.Forms.Principale.TextBox7.Text = "SI")
        ' Each case pairs a row of the FatturePR12 list with a line description its XML must
        ' contain: row 0 is invoice 1 (Libro), row 1 invoice 2 (Mouse).
        For Each caso In {New Object() {0, "<Descrizione>Libro</Descrizione>"}, New Object() {1, "<Descrizione>Mouse</Descrizione>"}}
            Dim riga = CInt(caso(0))
            ' riga + 1 answers are queued: the first load needs one Yes, and the second needs a
            ' further Yes to replace the document already shown, so row 1 queues two.
            Risposte(Enumerable.Repeat(MsgBoxResult.Yes, riga + 1).ToArray())
            Dim caricato = Ui(Function()
                                  Dim f = My.Forms.FatturePR12
                                  ' The row is made current before the private double-click
                                  ' handler is invoked through reflection.
                                  f.DataGridView20.CurrentCell = f.DataGridView20.Rows(riga).Cells(0)
                                  f.GetType().GetMethod("DataGridView20_CellDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).
                                      Invoke(f, {f.DataGridView20, New DataGridViewCellEventArgs(0, riga)})
                                  ' ComboBox61 shows the fiscal regime with its label, TextBox22
                                  ' its code and TextBox172 the XML preview.
                                  Return {f.ComboBox61.Text, f.TextBox22.Text, f.TextBox172.Text}
                              End Function)
            Assert.Equal({"RF18 Altro", "RF18"}, caricato.Take(2))
            Assert.Contains("<RegimeFiscale>RF18</RegimeFiscale>", caricato(2))
            Assert.Contains(CStr(caso(1)), caricato(2))
            Assert.Contains("<Denominazione>Negozio Prova Srl</Denominazione>", caricato(2))
            ' No warning that the regime is missing may appear.
            Assert.DoesNotContain("Attenzione! Regime Fiscale non indicato!", Messaggi())
        Next
        Ui(Sub() My.Forms.Principale.TextBox7.Text = modulo)
        ' FatturePR12 does not contain "Fattura" in its name, so the cleanup in Archivi would
        ' leave it open; it is closed here.
        Ui(Sub() My.Forms.FatturePR12.Close())
    End Sub

    ' An invoice as FatturePR12's save issues it (emettifatturaNORMALE: no payment flag or date, a
    ' first line naming the electronic invoice) loads in Lista Fatture and is converted with its lines.
    <Fact>
    Public Sub ListaFatture_FatturaElettronicaDiUnaFatturaSenzaDataPagamento()
        Pronto()
        Archivi()
        SvuotaFattureElettroniche()
        Dim oggi = Date.Today
        ' Unlike Fattura's rows, this one has an empty Pagamento, no Pagata or DataPag, and
        ' Numerazione '' instead of a space.
        Esegui("INSERT INTO Fatture (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione) VALUES (1," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'',0,0,0,'','')")
        ' The new ID is read back as max(ID) right after the insert, as in Fattura.
        Dim id = CLng(Valore("SELECT max(ID) FROM Fatture"))
        Esegui("INSERT INTO IvaFatture (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id & ",0,4,10,22)")
        Esegui("INSERT INTO ClienteFattura (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & id & ",'','Fatturato','Primo','Via Milano','5','20100','Milano','','FTTPRM80A01F205X','IT','MI','CN')")
        ' The first line is a note of quantity 0, and Taglio is 1 x 100 at 22%. Both are inserted
        ' in one statement, so their IDs follow that order.
        Esegui("INSERT INTO ContenutoFattura (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & id & ",'Fattura Elettronica N°1 Anno:" & oggi.Year & "','',0,0,0,0,'',0)," &
               "(" & id & ",'Taglio','NR',1,100,0.22,0,'',100)")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem15.PerformClick())
        Messaggi()
        Ui(Sub()
               ScegliNellaLista(My.Forms.VisualFattura, 0)
               My.Forms.VisualFattura.Button2.PerformClick()
           End Sub)
        Assert.Empty(Messaggi())
        ' Both descriptions reach the line table in ID order, the 0-quantity note first.
        Assert.Equal("Fattura Elettronica N°1 Anno:" & oggi.Year & ",Taglio",
                     Valore("SELECT group_concat(Descrizione) FROM (SELECT * FROM FattureElettronichePR12CorpoSalvaDatiBeniServiziDL ORDER BY ID)"))
    End Sub

    ' A received invoice stored as InsFatturaR stores it, with its protocol row.
    Private Shared Function FatturaR(n As Integer, numeroFornitore As String, righe As Object()()) As Long
        Dim oggi = Date.Today
        ' NumeroRBis holds the supplier's own number, separate from Numero. Pagata and DataPag are
        ' set as in Fattura.
        Esegui("INSERT INTO FattureR (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione,NumeroRBis,Pagata,DataPag) VALUES (" & n & "," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Contanti',0,0,0,'',' ','" & numeroFornitore & "','NO','" & oggi.ToString("yyyy-MM-dd") & " 00:00:00')")
        ' The ID is read back as max(ID) right after the insert, so nothing may be inserted into
        ' FattureR in between.
        Dim id = CLng(Valore("SELECT max(ID) FROM FattureR"))
        Esegui("INSERT INTO IntestazioneFatturaR (Fattura,Nome) VALUES (" & id & ",'Negozio Prova Srl')")
        Esegui("INSERT INTO IvaFattureR (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id & ",0,4,10,22)")
        ' The supplier is stored in ClienteFatturaR's RagSociale with Intestazione 'R', where
        ' issued invoices use 'CN'.
        Esegui("INSERT INTO ClienteFatturaR (Fattura,RagSociale,Cognome,Nome,Città,Intestazione) VALUES (" & id & ",'Ingrosso Fatture Spa','','','Bergamo','R')")
        ' The protocol number is 1000000000 plus the ID, so ID 7 gives 1000000007 and each invoice
        ' gets its own. Provenienza and IDProvenienza tie the row to the invoice, and the delete
        ' tests look it up by these two.
        Esegui("INSERT INTO Protocollo (NumProtocollo,Descrizione,Provenienza,IDProvenienza,Nota) VALUES (" & 1000000000 + id & ",'Fattura Ricevuta','FattureRicevute'," & id & ",'')")
        For Each r In righe
            Esegui("INSERT INTO ContenutoFatturaR (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & id & ",'" & r(1) & "','PZ'," & Inv(r(0)) & "," & Inv(r(2)) & "," & Inv(r(3) / 100) & ",0,''," & Inv(r(2)) & ")")
        Next
        Return id
    End Function

    <Fact>
    Public Sub RegistraFatturaRicevuta_RigheIvaProtocolloENumero()
        Pronto()
        Archivi()
        ' ToolStripMenuItem16 opens InsFatturaR.
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem16.PerformClick())
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.InsFatturaR
               Assert.Equal("1", f.TextBox1.Text)
               ' TextBox24 takes the supplier's number, which is stored as NumeroRBis.
               f.TextBox24.Text = "A-123"
               ' The supplier is picked by the full text of its list entry.
               Voce(f.ComboBox1, "Ingrosso Fatture Spa ( )")
               RigaDocumento(f, "PZ", "10", "Risme carta", "4,50", "22", "0,00")
               ' A discount of 5 on one toner at 35: (35 - 5) x 1,22 = 36,60.
               RigaDocumento(f, "PZ", "1", "Toner", "35", "22", "5")
           End Sub)
        ' 10 x 4,50 + 22% = 54,90; (35 - 5) + 22% = 36,60.
        Assert.Equal(91.5, Ui(Function() Totale(My.Forms.InsFatturaR)))
        Ui(Sub() My.Forms.InsFatturaR.Button2.PerformClick())
        Assert.Contains("Fattura registrata", Messaggi())
        Dim id = Valore("SELECT ID FROM FattureR WHERE Numero=1 AND Anno=" & Date.Today.Year)
        Assert.NotNull(id)
        Assert.Equal("A-123", Valore("SELECT NumeroRBis FROM FattureR WHERE ID=" & id))
        Assert.Equal(2L, Valore("SELECT count(*) FROM ContenutoFatturaR WHERE Fattura=" & id))
        ' The discount is stored as the amount 5.
        Assert.Equal(5.0, Valore("SELECT Sconto FROM ContenutoFatturaR WHERE Descrizione='Toner'"))
        Assert.Equal("Ingrosso Fatture Spa", Valore("SELECT RagSociale FROM ClienteFatturaR WHERE Fattura=" & id))
        ' The save adds one protocol row for the invoice.
        Assert.Equal(1L, Valore("SELECT count(*) FROM Protocollo WHERE Provenienza='FattureRicevute' AND IDProvenienza=" & id))
        ' After the save the form proposes number 2.
        Assert.Equal("2", Ui(Function() My.Forms.InsFatturaR.TextBox1.Text))
        ' Numbering A, a discount below 1 on two pieces, a 4% line kept at 4% when the date
        ' changes.
        Ui(Sub()
               Dim f = My.Forms.InsFatturaR
               ' ComboBox7 picks numbering A for the second invoice.
               Voce(f.ComboBox7, "A")
               Voce(f.ComboBox1, "Ingrosso Fatture Spa ( )")
               RigaDocumento(f, "PZ", "2", "Buste", "2,50", "22", "0,50")
               RigaDocumento(f, "PZ", "1", "Libro", "10", "4", "0,00")
           End Sub)
        ' (2 x 2,50 - 0,50) + 22% = 5,49; 10 + 4% = 10,40.
        Assert.Equal(15.89, Ui(Function() Totale(My.Forms.InsFatturaR)))
        ' The date moves to yesterday, or to tomorrow when today is the 1st, so it changes but
        ' stays in this month and year: the 1st becomes the 2nd, the 15th becomes the 14th.
        Ui(Sub() My.Forms.InsFatturaR.DateTimePicker1.Value = Date.Today.AddDays(If(Date.Today.Day = 1, 1, -1)))
        ' An unchanged total shows the date change kept each line's rate, the Libro line at 4%.
        Assert.Equal(15.89, Ui(Function() Totale(My.Forms.InsFatturaR)))
        Ui(Sub() My.Forms.InsFatturaR.Button2.PerformClick())
        Assert.Contains("Fattura registrata", Messaggi())
        ' The numbering A invoice is found by its series alone, since it is the only one so
        ' numbered.
        Dim idA = Valore("SELECT ID FROM FattureR WHERE Numerazione='A'")
        Assert.Equal(2L, Valore("SELECT count(*) FROM ContenutoFatturaR WHERE Fattura=" & idA))
        ' The 4% rate is stored as the fraction 0.04.
        Assert.Equal(0.04, Valore("SELECT AliquotaIVA FROM ContenutoFatturaR WHERE Descrizione='Libro'"))
    End Sub

    <Fact>
    Public Sub ModificaFatturaRicevuta_RigheENumeroFornitore()
        Pronto()
        Archivi()
        ' 2 x 60 at 22% gives 146,40, the total once the invoice is chosen.
        Dim id = FatturaR(1, "778", {New Object() {2, "Sedia", 60, 22}})
        ' ToolStripMenuItem17 opens ModFatturaR in local mode and zModFatturaR in server mode.
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem17.PerformClick())
        Ui(Sub() Scegli(My.Forms.ModFatturaR, Date.Today.Year, Date.Today.Month, 1))
        Assert.Equal(146.4, Ui(Function() Totale(My.Forms.ModFatturaR)))
        Ui(Sub()
               Dim f = My.Forms.ModFatturaR
               f.TextBox24.Text = "778/B"
               ' Lampada, 20 at 10%, adds 22,00: 146,40 + 22,00 = 168,40.
               RigaDocumento(f, "PZ", "1", "Lampada", "20", "10", "0,00")
           End Sub)
        Assert.Equal(168.4, Ui(Function() Totale(My.Forms.ModFatturaR)))
        Messaggi()
        Ui(Sub() My.Forms.ModFatturaR.Button6.PerformClick())
        Assert.Contains("Fattura modificata", Messaggi())
        ' The changed supplier number is saved.
        Assert.Equal("778/B", Valore("SELECT NumeroRBis FROM FattureR WHERE ID=" & id))
        Assert.Equal(CLng(Date.Today.Year), Valore("SELECT Anno FROM FattureR WHERE ID=" & id))
        Assert.Equal(2L, Valore("SELECT count(*) FROM ContenutoFatturaR WHERE Fattura=" & id))
        ' The 10% rate is stored as 0.1.
        Assert.Equal(0.1, Valore("SELECT AliquotaIVA FROM ContenutoFatturaR WHERE Descrizione='Lampada'"))
        ' A decimal price with a discount typed as 0, and a discount below 1 taken once from the
        ' line: 10,50 + 22% = 12,81; (2 x 5 - 0,50) + 22% = 11,59.
        Ui(Sub()
               Dim f = My.Forms.ModFatturaR
               RigaDocumento(f, "PZ", "1", "Cavo", "10,50", "22", "0")
               RigaDocumento(f, "PZ", "2", "Spina", "5", "22", "0,50")
           End Sub)
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        ' 168,40 + 12,81 + 11,59 = 192,80.
        Assert.Equal(192.8, Ui(Function() Totale(My.Forms.ModFatturaR)))
        ' A line whose quantity is no number is not added, and the totals stay.
        Ui(Sub() RigaDocumento(My.Forms.ModFatturaR, "PZ", ",", "Penna", "2", "22", "0"))
        Assert.Contains(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        ' Four lines: Sedia, Lampada, Cavo and Spina.
        Assert.Equal(4, Ui(Function() My.Forms.ModFatturaR.DataGridView1.Rows.Count))
        Assert.Equal(192.8, Ui(Function() Totale(My.Forms.ModFatturaR)))
        ' Nor is a line whose discount, typed first, is no number.
        Ui(Sub()
               ' The discount box holds "," before the other boxes are filled.
               My.Forms.ModFatturaR.TextBox14.Text = ","
               RigaDocumento(My.Forms.ModFatturaR, "PZ", "1", "Gomma", "2", "22", ",")
           End Sub)
        Assert.Contains(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Assert.Equal(4, Ui(Function() My.Forms.ModFatturaR.DataGridView1.Rows.Count))
        Assert.Equal(192.8, Ui(Function() Totale(My.Forms.ModFatturaR)))
    End Sub

    ' Modifica Fattura Ricevuta on an invoice whose supplier is no longer in the archive, local and
    ' on the server: it is saved with the supplier shown.
    <Fact>
    Public Sub ModificaFatturaRicevuta_FornitoreNonPiuInArchivio()
        Pronto()
        Archivi()
        Dim id = FatturaR(1, "779", {New Object() {1, "Sedia", 60, 22}})
        ' The supplier is removed after the invoice is made, so the stored invoice names a
        ' supplier no longer in Fornitori.
        Esegui("DELETE FROM Fornitori WHERE RagioneSociale='Ingrosso Fatture Spa'")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem17.PerformClick())
        Ui(Sub() Scegli(My.Forms.ModFatturaR, Date.Today.Year, Date.Today.Month, 1))
        Messaggi()
        Ui(Sub() My.Forms.ModFatturaR.Button6.PerformClick())
        Dim m = Messaggi()
        Assert.DoesNotContain(m, Function(x) x.StartsWith("Unexpected error"))
        Assert.Contains("Fattura modificata", m)
        Assert.Equal("Ingrosso Fatture Spa Bergamo", Valore("SELECT RagSociale || ' ' || Città FROM ClienteFatturaR WHERE Fattura=" & id))
        ' The same case on the server. id is reused for the server invoice's ID.
        AvviaServer()
        Dim oggi = Date.Today
        Server("INSERT INTO FattureR (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione,NumeroRBis) VALUES (1," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Contanti',0,0,0,'','','779')")
        id = Server("SELECT max(ID) FROM FattureR")
        Server("INSERT INTO IvaFattureR (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id & ",0,4,10,22)")
        Server("INSERT INTO IntestazioneFatturaR (Fattura,Nome) VALUES (" & id & ",'Negozio Prova Srl')")
        ' Every column is named, and the unused ones hold empty strings.
        Server("INSERT INTO ClienteFatturaR (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & id & ",'Ingrosso Fatture Spa','','','','','','Bergamo','','','','','R')")
        Server("INSERT INTO ContenutoFatturaR (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & id & ",'Sedia','PZ',1,60,0.22,0,'',60)")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem17.PerformClick())
        ' In server mode the menu item opened zModFatturaR, where the same invoice number is
        ' chosen.
        Ui(Sub() Scegli(My.Forms.zModFatturaR, oggi.Year, oggi.Month, 1))
        Messaggi()
        Ui(Sub() My.Forms.zModFatturaR.Button6.PerformClick())
        m = Messaggi()
        Assert.DoesNotContain(m, Function(x) x.StartsWith("Unexpected error"))
        Assert.Contains("Fattura modificata", m)
        ' The server query joins with concat where the local one uses ||.
        Assert.Equal("Ingrosso Fatture Spa Bergamo", Server("SELECT concat(RagSociale,' ',Città) FROM ClienteFatturaR WHERE Fattura=" & id))
    End Sub

    <Fact>
    Public Sub CancellaFatturaRicevuta_TogliFatturaRigheEProtocollo()
        Pronto()
        Archivi()
        ' A received invoice of series B with the same number and year comes first and stays.
        Dim serie = FatturaR(1, "B-1", {New Object() {1, "Carta", 5, 22}})
        ' Series B and a different supplier name set this invoice apart from the one under test,
        ' which has the same number and year.
        Esegui("UPDATE FattureR SET Numerazione='B' WHERE ID=" & serie)
        Esegui("UPDATE ClienteFatturaR SET RagSociale='Serie B Srl' WHERE Fattura=" & serie)
        ' The invoice under test: one toner, 35 x 1,22 = 42,70.
        Dim id = FatturaR(1, "F-55", {New Object() {1, "Toner", 35, 22}})
        ' A supplier listed before the invoice's one: the supplier code is the chosen supplier's.
        Esegui("DELETE FROM Fornitori WHERE RagioneSociale='Alfa Fatture Srl'")
        ' Alfa exists only while the form loads and the invoice is chosen, and it is deleted right
        ' after.
        Esegui("INSERT INTO Fornitori (RagioneSociale,Cognome,Nome) VALUES ('Alfa Fatture Srl','','')")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem18.PerformClick())
        Ui(Sub() Scegli(My.Forms.DelFatturaR, Date.Today.Year, Date.Today.Month, 1))
        Esegui("DELETE FROM Fornitori WHERE RagioneSociale='Alfa Fatture Srl'")
        ' TextBox6 must hold the ID of Ingrosso, the supplier of the chosen invoice, and not the
        ' ID of a supplier listed before it.
        Assert.Equal(CStr(Valore("SELECT ID FROM Fornitori WHERE RagioneSociale='Ingrosso Fatture Spa'")), Ui(Function() My.Forms.DelFatturaR.TextBox6.Text))
        ' The month's first invoice, which choosing the month shows.
        Assert.Equal({"Toner"}, Ui(Function() My.Forms.DelFatturaR.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(3).Value)).ToArray()))
        ' TextBox20 shows the name of the invoice's supplier.
        Assert.Equal("Ingrosso Fatture Spa", Ui(Function() My.Forms.DelFatturaR.TextBox20.Text))
        Assert.Equal(42.7, Ui(Function() Totale(My.Forms.DelFatturaR)))
        ' An exempt line (rate 0) adds its amount untaxed; a line whose quantity is no number is
        ' not added, and the totals stay.
        Messaggi()
        ' Manuale, 2 x 5 at 0%, adds 10,00 untaxed: 42,70 + 10 = 52,70.
        Ui(Sub() RigaDocumento(My.Forms.DelFatturaR, "PZ", "2", "Manuale", "5", "0", "0"))
        Assert.Empty(Messaggi())
        Assert.Equal(52.7, Ui(Function() Totale(My.Forms.DelFatturaR)))
        Ui(Sub() RigaDocumento(My.Forms.DelFatturaR, "PZ", ",", "Penna", "2", "22", "0"))
        Assert.Contains(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        ' Two lines remain: Toner and Manuale.
        Assert.Equal(2, Ui(Function() My.Forms.DelFatturaR.DataGridView1.Rows.Count))
        Assert.Equal(52.7, Ui(Function() Totale(My.Forms.DelFatturaR)))
        ' The answer Yes is queued before Button6 asks for confirmation.
        Risposte(MsgBoxResult.Yes)
        Ui(Sub() My.Forms.DelFatturaR.Button6.PerformClick())
        Assert.Equal(0L, Valore("SELECT count(*) FROM FattureR WHERE ID=" & id))
        Assert.Equal(0L, Valore("SELECT count(*) FROM ContenutoFatturaR WHERE Fattura=" & id))
        ' The protocol row goes with the invoice.
        Assert.Equal(0L, Valore("SELECT count(*) FROM Protocollo WHERE Provenienza='FattureRicevute' AND IDProvenienza=" & id))
        ' The series B invoice with the same number stays.
        Assert.Equal(1L, Valore("SELECT count(*) FROM FattureR WHERE ID=" & serie))
    End Sub

    ' An invoice with no register row is still deleted and the deletion logged; a click on an
    ' extra-charge box holding "0,00" empties that box, not the price box.
    <Fact>
    Public Sub CancellaFatturaRicevuta_SenzaProtocollo_OperazioneEBoxCliccato()
        Pronto()
        Archivi()
        Dim id = FatturaR(1, "F-56", {New Object() {1, "Toner", 35, 22}})
        ' The protocol row is removed so the delete runs with none to remove.
        Esegui("DELETE FROM Protocollo WHERE Provenienza='FattureRicevute' AND IDProvenienza=" & id)
        ' Earlier deletion log rows are removed first, so exactly one is expected afterwards.
        Esegui("DELETE FROM Operazioni WHERE Testo LIKE 'Eliminata la Fattura(R)%'")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem18.PerformClick())
        Ui(Sub() Scegli(My.Forms.DelFatturaR, Date.Today.Year, Date.Today.Month, 1))
        Ui(Sub()
               Dim f = My.Forms.DelFatturaR
               ' TextBox12 and the box under test are set to 0,00 on each pass, so each click
               ' starts from the same state.
               For Each nome In {"TextBox15", "TextBox16", "TextBox17"}
                   f.TextBox12.Text = "0,00"
                   C(f, nome).Text = "0,00"
                   f.GetType().GetMethod(nome & "_MouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).
                       Invoke(f, {C(f, nome), New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
                   Assert.Equal("", C(f, nome).Text)
                   Assert.Equal("0,00", f.TextBox12.Text)
               Next
           End Sub)
        Messaggi()
        Risposte(MsgBoxResult.Yes)
        ' Button6 deletes after the queued Yes.
        Ui(Sub() My.Forms.DelFatturaR.Button6.PerformClick())
        Assert.Contains("Fattura eliminata", Messaggi())
        Assert.Equal(0L, Valore("SELECT count(*) FROM FattureR WHERE ID=" & id))
        ' The log text names number and year: "Eliminata la Fattura(R) N°1 del " followed by the
        ' year.
        Assert.Equal(1L, Valore("SELECT count(*) FROM Operazioni WHERE Testo='Eliminata la Fattura(R) N°1 del " & Date.Today.Year & "'"))
    End Sub

    <Fact>
    Public Sub ListaFattureRicevute_MostraLaFatturaELaSalvaNelSuoAnno()
        Pronto()
        Archivi()
        ' 10 x 4,50 x 1,22 = 54,90.
        Dim id = FatturaR(1, "F-55", {New Object() {10, "Risme carta", 4.5, 22}})
        Esegui("UPDATE ContenutoFatturaR SET CODICE='RC-1' WHERE Fattura=" & id)
        ' A line code and a full supplier address, which the save must keep.
        Esegui("UPDATE ClienteFatturaR SET Via='Via Bergamo',N='7',CAP='24100' WHERE Fattura=" & id)
        ' ToolStripMenuItem19 opens VisualFatturaR in local mode and zVisualFatturaR in server
        ' mode.
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem19.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.VisualFatturaR
               Assert.Equal(1, f.DataGridView4.Rows.Count)
               f.DataGridView4.CurrentCell = f.DataGridView4.Rows(0).Cells(0)
               f.GetType().GetMethod("DataGridView4_MouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).
                   Invoke(f, {f.DataGridView4, New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0)})
           End Sub)
        ' TextBox24 shows the supplier's number F-55.
        Assert.Equal("F-55", Ui(Function() My.Forms.VisualFatturaR.TextBox24.Text))
        Assert.Equal(54.9, Ui(Function() Totale(My.Forms.VisualFatturaR)))
        ' Salva Modifiche: the line keeps its rate, code and price; the supplier its address, in
        ' place, and heading.
        Messaggi()
        Ui(Sub() My.Forms.VisualFatturaR.Button6.PerformClick())
        Dim salva = Messaggi()
        Assert.DoesNotContain(salva, Function(x) x.StartsWith("Unexpected error"))
        Assert.Contains("Fattura modificata", salva)
        ' Rate 0.22 and Prez3 4.5 as the local store prints them, with the code RC-1.
        Assert.Equal("Risme carta:0.22:RC-1:4.5", Valore("SELECT Descrizione||':'||AliquotaIVA||':'||CODICE||':'||Prez3 FROM ContenutoFatturaR WHERE Fattura=" & id))
        ' Address, city and Intestazione R are written back as they were.
        Assert.Equal("Via Bergamo 7 24100 Bergamo R", Valore("SELECT Via||' '||N||' '||CAP||' '||Città||' '||Intestazione FROM ClienteFatturaR WHERE Fattura=" & id))
        ' A line whose quantity is emptied after "Inserisci Riga" came on is not added, and the
        ' totals stay. The unit and rate lists are empty here: unit and rate are pasted into their
        ' boxes.
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.VisualFatturaR
               f.TextBox11.Text = "Penne"
               f.ComboBox2.Text = "PZ"
               f.ComboBox3.Text = "10"
               f.TextBox10.Text = "2"
               f.TextBox12.Text = "3"
               f.TextBox14.Text = "0"
               ' Button5 came on with every box filled.
               Assert.True(f.Button5.Enabled)
               ' The quantity is emptied only after Button5 was enabled.
               f.TextBox10.Text = ""
               f.Button5.PerformClick()
           End Sub)
        Assert.Contains(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        ' Still only the Risme carta line.
        Assert.Equal(1, Ui(Function() My.Forms.VisualFatturaR.DataGridView1.Rows.Count))
        Assert.Equal(54.9, Ui(Function() Totale(My.Forms.VisualFatturaR)))
        ' A second save still keeps the invoice's year.
        Ui(Sub() My.Forms.VisualFatturaR.Button6.PerformClick())
        Assert.Equal(CLng(Date.Today.Year), Valore("SELECT Anno FROM FattureR WHERE ID=" & id))
    End Sub

    ' Server mode, Lista Fatture Ricevute: "Salva Modifiche" rewrites the lines with their rate, code,
    ' decimal price and discount and the supplier shown into the received invoice, and leaves the
    ' issued invoice with the same ID alone.
    <Fact>
    Public Sub zListaFattureRicevute_SalvaRigheEFornitore()
        Pronto()
        AvviaServer()
        Dim oggi = Date.Today
        Server("INSERT INTO DatiFatture (ID,Nome,Via,N,CAP,Citta,Stato,Piva,CF) VALUES (1,'Negozio Prova Srl','Via Roma','10','00100','Roma (RM)','Italia','01234567890','01234567890')")
        Server("INSERT INTO FattureR (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione,NumeroRBis) VALUES (1," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Contanti',0,0,0,'','','F-60')")
        Dim id = Server("SELECT max(ID) FROM FattureR")
        Server("INSERT INTO IvaFattureR (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id & ",0,4,10,22)")
        Server("INSERT INTO IntestazioneFatturaR (Fattura,Nome) VALUES (" & id & ",'Negozio Prova Srl')")
        Server("INSERT INTO ClienteFatturaR (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & id & ",'Ingrosso Fatture Spa','','','Via Bergamo','7','24100','Bergamo','09876543210','','','BG','R')")
        ' (60,50 - 0,50) x 1,22 = 73,20, the total checked once the invoice is chosen.
        Server("INSERT INTO ContenutoFatturaR (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & id & ",'Sedia','PZ',1,60.5,0.22,0.5,'SD-1',60.5)")
        ' An issued-invoice customer row with the same ID as the received invoice. The save must
        ' leave it untouched, as the last check shows.
        Server("INSERT INTO ClienteFattura (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & id & ",'','Fatturato','Primo','Via Milano','5','20100','Milano','','','','','CN')")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem19.PerformClick())
        Ui(Sub() ScegliNellaLista(My.Forms.zVisualFatturaR, 0))
        Assert.Equal(73.2, Ui(Function() Totale(My.Forms.zVisualFatturaR)))
        Messaggi()
        Ui(Sub() My.Forms.zVisualFatturaR.Button6.PerformClick())
        Dim m = Messaggi()
        Assert.DoesNotContain(m, Function(x) x.StartsWith("Unexpected error"))
        Assert.Contains("Fattura modificata", m)
        ' round(AliquotaIVA*100) gives 22 whatever the column's scale, and round(Prez3,2) gives
        ' 60.50.
        Assert.Equal("Sedia:22:SD-1:60.50:0.50:60.50", CStr(Server("SELECT concat(Descrizione,':',round(AliquotaIVA*100),':',CODICE,':',PrezzoUni,':',Sconto,':',round(Prez3,2)) FROM ContenutoFatturaR WHERE Fattura=" & id)))
        ' Provincia BG is kept, and concat_ws joins the columns with spaces.
        Assert.Equal("Via Bergamo 7 24100 Bergamo BG R", CStr(Server("SELECT concat_ws(' ',Via,N,CAP,Città,Provincia,Intestazione) FROM ClienteFatturaR WHERE Fattura=" & id)))
        Assert.Equal("Primo Via Milano", CStr(Server("SELECT concat(Nome,' ',Via) FROM ClienteFattura WHERE Fattura=" & id)))
    End Sub

    <Fact>
    Public Sub zModificaFattura_RigaConPrezzoDecimale()
        Pronto()
        AvviaServer()
        Server("INSERT INTO DatiFatture (ID,Nome,Via,N,CAP,Citta,Stato,Piva,CF) VALUES (1,'Negozio Prova Srl','Via Roma','10','00100','Roma (RM)','Italia','01234567890','01234567890')")
        ' Another customer comes first in the list.
        Server("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,ResCitta) VALUES ('','Fatturato','Primo','Milano'),('','Altro','Cliente','Roma')")
        Dim oggi = Date.Today
        ' Invoice 1 of this month, series a single space.
        Server("INSERT INTO Fatture (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione,IPC,MarchioCE) VALUES (1," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Contanti',0,0,0,'',' ',0,'NO')")
        Dim id = Server("SELECT max(ID) FROM Fatture")
        Server("INSERT INTO IvaFatture (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id & ",0,4,10,22)")
        Server("INSERT INTO IntestazioneFattura (Fattura,Nome) VALUES (" & id & ",'Negozio Prova Srl')")
        Server("INSERT INTO ClienteFattura (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & id & ",'','Fatturato','Primo','','','','Milano','','','','','CN')")
        ' 3 x 12,50 at 22%, no discount.
        Server("INSERT INTO ContenutoFattura (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & id & ",'Cavo HDMI','PZ',3,12.5,0.22,0,'',12.5)")
        Server("INSERT INTO Misura (Nome) VALUES ('PZ')")
        Server("INSERT INTO Table01 (CampoA1,CampoA2) VALUES ('" & id & "','')")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem13.PerformClick())
        Messaggi()
        ' The customer on file is picked in the list; "Modifica Riga" recomputes a line whose price
        ' has decimals and whose discount is typed without them.
        Ui(Sub()
               Dim f = My.Forms.zModFattura
               ' Choosing the invoice must select "Fatturato Primo" in ComboBox8, even though
               ' "Altro Cliente" is inserted too.
               Scegli(f, oggi.Year, oggi.Month, 1)
               Assert.Equal("Fatturato Primo", f.ComboBox8.SelectedItem)
               ' Clicking cell 3 of row 0, the description column, loads the line for editing.
               f.DataGridView1.CurrentCell = f.DataGridView1.Rows(0).Cells(3)
               f.GetType().GetMethod("DataGridView1_CellClick", BindingFlags.Instance Or BindingFlags.NonPublic).
                   Invoke(f, {f.DataGridView1, New DataGridViewCellEventArgs(3, 0)})
               f.TextBox10.Text = "4"
               f.TextBox14.Text = "0"
               ' In zModFattura, Button2 applies the changed line: 4 x 12,50 x 1,22 = 61,00.
               f.Button2.PerformClick()
           End Sub)
        Assert.Empty(Messaggi())
        Assert.Equal(61.0, Ui(Function() CDbl(My.Forms.zModFattura.DataGridView1.Rows(0).Cells(8).Value)))
        ' A line whose discount is no number is not added.
        Ui(Sub() RigaDocumento(My.Forms.zModFattura, "PZ", "1", "Penna", "2", "22", ","))
        Assert.Contains(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Assert.Equal(1, Ui(Function() My.Forms.zModFattura.DataGridView1.Rows.Count))
        ' With "Copia intestazione" the customer is copied from the archive, surname and name each
        ' in its own column.
        Ui(Sub()
               My.Forms.zModFattura.CheckBox2.Checked = True
               My.Forms.zModFattura.Button6.PerformClick()
           End Sub)
        Assert.Equal({"Fattura modificata"}, Messaggi().ToArray())
        ' The stored line is 4 x 12,50 = 50.
        Assert.Equal(50.0, CDbl(Server("SELECT Quantità*PrezzoUni FROM ContenutoFattura WHERE Fattura=" & id)))
        ' With CheckBox2 ticked, surname and name are copied from the archive into their own
        ' columns.
        Assert.Equal("Fatturato Primo", Server("SELECT concat(Cognome,' ',Nome) FROM ClienteFattura WHERE Fattura=" & id))
    End Sub

    ' Server mode: an invoice whose customer is no longer in the archive is saved with the
    ' customer shown.
    <Fact>
    Public Sub zModificaFattura_ClienteNonPiuInArchivio()
        Pronto()
        AvviaServer()
        Dim oggi = Date.Today
        ' No Anagrafica rows are seeded on the server at all, so the invoice's customer is found
        ' in no archive.
        Server("INSERT INTO Fatture (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione,IPC,MarchioCE) VALUES (1," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Contanti',0,0,0,'',' ',0,'NO')")
        Dim id = Server("SELECT max(ID) FROM Fatture")
        Server("INSERT INTO IvaFatture (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id & ",0,4,10,22)")
        Server("INSERT INTO IntestazioneFattura (Fattura,Nome) VALUES (" & id & ",'Negozio Prova Srl')")
        Server("INSERT INTO ClienteFattura (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & id & ",'','Fatturato','Terzo','','','','Milano','','','','','CN')")
        Server("INSERT INTO ContenutoFattura (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & id & ",'Libro','PZ',1,10,0.22,0,'',10)")
        Server("INSERT INTO Table01 (CampoA1,CampoA2) VALUES ('" & id & "','')")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem13.PerformClick())
        Ui(Sub() Scegli(My.Forms.zModFattura, oggi.Year, oggi.Month, 1))
        Messaggi()
        Ui(Sub() My.Forms.zModFattura.Button6.PerformClick())
        Dim m = Messaggi()
        Assert.DoesNotContain(m, Function(x) x.StartsWith("Unexpected error"))
        Assert.Contains("Fattura modificata", m)
        Assert.Equal("Fatturato Terzo Milano", Server("SELECT concat(Cognome,' ',Nome,' ',Città) FROM ClienteFattura WHERE Fattura=" & id))
        ' The single line is kept.
        Assert.Equal(1L, CLng(Server("SELECT count(*) FROM ContenutoFattura WHERE Fattura=" & id)))
    End Sub

    ' Lista Fatture: a line of 3 at 10,00 with 22% VAT and a discount of 0,50 totals (30 - 0,50) * 1,22
    ' = 35,99; the discount comes off the line once, not off each VAT-inclusive unit price.
    <Fact>
    Public Sub ListaFatture_RigaConScontoSottoUnEuro()
        Pronto()
        Archivi()
        Dim id = Fattura(1, "Fatturato", "Primo", {New Object() {3, "Cavo HDMI", 10, 22}})
        ' Sconto is set directly to 0.5, because Fattura always writes 0.
        Esegui("UPDATE ContenutoFattura SET Sconto=0.5 WHERE Fattura=" & id)
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem15.PerformClick())
        Ui(Sub() ScegliNellaLista(My.Forms.VisualFattura, 0))
        ' (30 - 0,50) x 1,22 = 35,99.
        Assert.Equal(35.99, Ui(Function() CDbl(My.Forms.VisualFattura.DataGridView1.Rows(0).Cells(8).Value)))
    End Sub

    ' Cancella Fattura: a line of 3 at 10,00 with 22% VAT and a discount of 0,50 totals
    ' (30 - 0,50) * 1,22 = 35,99, not (12,20 - 0,50) * 3 = 35,10.
    <Fact>
    Public Sub CancellaFattura_RigaConScontoSottoUnEuro()
        Pronto()
        Archivi()
        Dim id = Fattura(1, "Fatturato", "Primo", {New Object() {3, "Cavo HDMI", 10, 22}})
        Esegui("UPDATE ContenutoFattura SET Sconto=0.5 WHERE Fattura=" & id)
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem14.PerformClick())
        Messaggi()
        Ui(Sub() Scegli(My.Forms.DelFattura, Date.Today.Year, Date.Today.Month, 1))
        ' The same line loaded in DelFattura gives the same 35,99.
        Assert.Equal(35.99, Ui(Function() CDbl(My.Forms.DelFattura.DataGridView1.Rows(0).Cells(8).Value)))
    End Sub

    ' Server mode: the same line, and the customer of the invoice in the chosen series, though
    ' another series has an invoice with the same number and year.
    <Fact>
    Public Sub zCancellaFattura_RigaConScontoSottoUnEuroNellaSuaSerie()
        Pronto()
        AvviaServer()
        Dim oggi = Date.Today
        ' Series B (Secondo) is inserted first, then series " " (Primo). Both are number 1 of this
        ' month with the same discounted line.
        For Each x In {New String() {"B", "Secondo"}, New String() {" ", "Primo"}}
            Server("INSERT INTO Fatture (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione,IPC,MarchioCE) VALUES (1," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Contanti',0,0,0,'','" & x(0) & "',0,'NO')")
            Dim id = Server("SELECT max(ID) FROM Fatture")
            Server("INSERT INTO IvaFatture (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id & ",0,4,10,22)")
            Server("INSERT INTO ClienteFattura (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & id & ",'','Fatturato','" & x(1) & "','','','','Milano','','','','','CN')")
            Server("INSERT INTO ContenutoFattura (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & id & ",'Cavo HDMI','PZ',3,10,0.22,0.5,'',10)")
        Next
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem14.PerformClick())
        Messaggi()
        Ui(Sub() Scegli(My.Forms.zDelFattura, oggi.Year, oggi.Month, 1))
        ' Number 1 picks the " " series invoice: TextBox21 shows Primo, not Secondo of the B
        ' invoice inserted first.
        Assert.Equal("Primo", Ui(Function() My.Forms.zDelFattura.TextBox21.Text))
        Assert.Equal(35.99, Ui(Function() CDbl(My.Forms.zDelFattura.DataGridView1.Rows(0).Cells(8).Value)))
    End Sub

    ' In a Cancella form showing invoice 1 (a toner at 35,00 + 22% = 42,70): a line at 22% is added
    ' and the toner taken off (Harness.RigaAl22ERigaTolta), the 22% row read after both.
    Private Shared Function TonerTolto(f As Form) As Double()
        ' Chooses invoice 1 of this month, the only invoice each caller has made.
        Scegli(f, Date.Today.Year, Date.Today.Month, 1)
        Return RigaAl22ERigaTolta(f, "PZ", 0, 3)
    End Function

    ' Cancella Fattura, local and server: a line at the invoice's 22% gets its VAT and counts in
    ' the 22% row; taking the toner off takes its 42,70 off that row and the total.
    <Fact>
    Public Sub CancellaFattura_RigaAl22ERigaTolta()
        Pronto()
        Archivi()
        Fattura(1, "Fatturato", "Primo", {New Object() {1, "Toner", 35, 22}})
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem14.PerformClick())
        Messaggi()
        ' 67,10 is the toner's 42,70 plus the new line's 24,40. 24,40 is what remains once the
        ' toner is off.
        Assert.Equal({24.4, 67.1, 24.4, 24.4}, Ui(Function() TonerTolto(My.Forms.DelFattura)))
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        ' The server half seeds only server tables, and the local invoice is not used again.
        AvviaServer()
        Dim oggi = Date.Today
        Server("INSERT INTO Misura (Nome) VALUES ('PZ')")
        Server("INSERT INTO Fatture (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione,IPC,MarchioCE) VALUES (1," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Contanti',0,0,0,'',' ',0,'NO')")
        Dim id = Server("SELECT max(ID) FROM Fatture")
        Server("INSERT INTO IvaFatture (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id & ",0,4,10,22)")
        Server("INSERT INTO ClienteFattura (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & id & ",'','Fatturato','Primo','','','','Milano','','','','','CN')")
        Server("INSERT INTO ContenutoFattura (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & id & ",'Toner','PZ',1,35,0.22,0,'',35)")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem14.PerformClick())
        Messaggi()
        ' The same four values are expected from zDelFattura.
        Assert.Equal({24.4, 67.1, 24.4, 24.4}, Ui(Function() TonerTolto(My.Forms.zDelFattura)))
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
    End Sub

    ' A received invoice without lines loads with no error box, in the local file and on the
    ' server, there also without its VAT-rates row (the default rates are shown).
    <Fact>
    Public Sub CancellaFatturaRicevuta_FatturaSenzaRighe()
        Pronto()
        Archivi()
        ' An empty array of lines: the invoice has no ContenutoFatturaR rows.
        FatturaR(1, "F-57", {})
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem18.PerformClick())
        Messaggi()
        Ui(Sub() Scegli(My.Forms.DelFatturaR, Date.Today.Year, Date.Today.Month, 1))
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Assert.Equal("Ingrosso Fatture Spa", Ui(Function() My.Forms.DelFatturaR.TextBox20.Text))
        AvviaServer()
        Dim oggi = Date.Today
        Server("INSERT INTO FattureR (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione,NumeroRBis) VALUES (1," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Contanti',0,0,0,'','','F-57')")
        ' The ID is read inline with max(ID), and no IvaFattureR row is inserted on the server.
        Server("INSERT INTO ClienteFatturaR (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & Server("SELECT max(ID) FROM FattureR") & ",'Ingrosso Fatture Spa','','','','','','Bergamo','','','','','R')")
        ' Alfa comes before Ingrosso, as in the local delete test, so TextBox6 must match the
        ' invoice's supplier and not the first one.
        Server("INSERT INTO Fornitori (RagioneSociale,Cognome,Nome) VALUES ('Alfa Fatture Srl','',''),('Ingrosso Fatture Spa','','')")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem18.PerformClick())
        Messaggi()
        Ui(Sub() Scegli(My.Forms.zDelFatturaR, oggi.Year, oggi.Month, 1))
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Assert.Equal(CStr(Server("SELECT ID FROM Fornitori WHERE RagioneSociale='Ingrosso Fatture Spa'")), Ui(Function() My.Forms.zDelFatturaR.TextBox6.Text))
        Assert.Equal("Ingrosso Fatture Spa", Ui(Function() My.Forms.zDelFatturaR.TextBox20.Text))
    End Sub

    ' Cancella Fattura Ricevuta, local and server: a line at the invoice's 22% counts in the 22%
    ' row; taking the toner off takes its 42,70 off that row and the total.
    <Fact>
    Public Sub CancellaFatturaRicevuta_RigaAl22ERigaTolta()
        Pronto()
        Archivi()
        FatturaR(1, "F-58", {New Object() {1, "Toner", 35, 22}})
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem18.PerformClick())
        Messaggi()
        ' Same values as for issued invoices: 42,70 + 24,40 = 67,10, then 24,40 once the toner is
        ' off.
        Assert.Equal({24.4, 67.1, 24.4, 24.4}, Ui(Function() TonerTolto(My.Forms.DelFatturaR)))
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        AvviaServer()
        Dim oggi = Date.Today
        Server("INSERT INTO Misura (Nome) VALUES ('PZ')")
        Server("INSERT INTO FattureR (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione,NumeroRBis) VALUES (1," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Contanti',0,0,0,'','','F-58')")
        Dim id = Server("SELECT max(ID) FROM FattureR")
        Server("INSERT INTO IvaFattureR (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id & ",0,4,10,22)")
        Server("INSERT INTO ClienteFatturaR (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & id & ",'Ingrosso Fatture Spa','','','','','','Bergamo','','','','','R')")
        Server("INSERT INTO ContenutoFatturaR (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & id & ",'Toner','PZ',1,35,0.22,0,'',35)")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem18.PerformClick())
        Messaggi()
        ' The server form gives the same four values.
        Assert.Equal({24.4, 67.1, 24.4, 24.4}, Ui(Function() TonerTolto(My.Forms.zDelFatturaR)))
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
    End Sub

    ' Server mode: an invoice whose exemption note row is missing fails to load with an error box,
    ' and the next invoice chosen loads all the same.
    <Fact>
    Public Sub zModificaFattura_DopoUnErroreLaFatturaSeguenteSiCarica()
        Pronto()
        AvviaServer()
        Server("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,ResCitta) VALUES ('','Fatturato','Primo','Milano')")
        Dim oggi = Date.Today
        ' Invoice 1 has no exemption note (ARTIVA ''). Invoice 2 names "Art. 15" but has no note
        ' row, which makes its load fail.
        For Each x In {New String() {"1", "", "Primo"}, New String() {"2", "Art. 15", "Secondo"}}
            Server("INSERT INTO Fatture (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione,IPC,MarchioCE) VALUES (" & x(0) & "," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Contanti',0,0,0,'" & x(1) & "',' ',0,'NO')")
            Dim id = Server("SELECT max(ID) FROM Fatture")
            Server("INSERT INTO IvaFatture (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id & ",0,4,10,22)")
            Server("INSERT INTO ClienteFattura (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & id & ",'','Fatturato','" & x(2) & "','','','','Milano','','','','','CN')")
            Server("INSERT INTO ContenutoFattura (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & id & ",'Cavo HDMI','PZ',1,10,0.22,0,'',10)")
        Next
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem13.PerformClick())
        Ui(Sub() Scegli(My.Forms.zModFattura, oggi.Year, oggi.Month, 1))
        Messaggi()
        ' Only the number picker changes: first to 2, then back to 1.
        Ui(Sub() Voce(My.Forms.zModFattura.ComboBox7, 2))
        Assert.Contains(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Ui(Sub() Voce(My.Forms.zModFattura.ComboBox7, 1))
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        ' TextBox21 shows the customer's name, Primo of invoice 1, so the load after the error
        ' completed.
        Assert.Equal("Primo", Ui(Function() My.Forms.zModFattura.TextBox21.Text))
    End Sub

    ' Server mode, Lista Fatture: an invoice without its VAT-rates row loads with no error box (the
    ' default rates are used); after an invoice whose exemption note row is missing fails to load,
    ' the first one loads again.
    <Fact>
    Public Sub zListaFatture_FatturaSenzaAliquoteEDopoUnErroreLaSeguenteSiCarica()
        Pronto()
        AvviaServer()
        Dim oggi = Date.Today
        For Each x In {New String() {"1", "", "Primo"}, New String() {"2", "Art. 15", "Secondo"}}
            Server("INSERT INTO Fatture (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione,IPC,MarchioCE) VALUES (" & x(0) & "," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Contanti',0,0,0,'" & x(1) & "',' ',0,'NO')")
            Dim id = Server("SELECT max(ID) FROM Fatture")
            ' Only invoice 2 gets its IvaFatture row, so invoice 1 loads on the default rates.
            If x(0) = "2" Then Server("INSERT INTO IvaFatture (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id & ",0,4,10,22)")
            Server("INSERT INTO ClienteFattura (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & id & ",'','Fatturato','" & x(2) & "','','','','Milano','','','','','CN')")
            Server("INSERT INTO ContenutoFattura (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & id & ",'Cavo HDMI','PZ',1,10,0.22,0,'',10)")
        Next
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem15.PerformClick())
        Messaggi()
        ' The list shows the newest number first: row 0 is invoice 2, row 1 invoice 1.
        Dim scegli = Sub(riga As Integer)
                         Ui(Sub()
                                Dim f = My.Forms.zVisualFattura
                                f.DataGridView4.CurrentCell = f.DataGridView4.Rows(riga).Cells(0)
                                f.GetType().GetMethod("DataGridView4_MouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).
                                    Invoke(f, {f.DataGridView4, New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0)})
                            End Sub)
                     End Sub
        ' Row 1 is invoice 1, the one without rates.
        scegli(1)
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Assert.Equal("Primo", Ui(Function() My.Forms.zVisualFattura.TextBox21.Text))
        Assert.Equal("Cavo HDMI", Ui(Function() CStr(My.Forms.zVisualFattura.DataGridView1.Rows(0).Cells(3).Value)))
        ' Row 0 is invoice 2, whose missing note row makes the load fail.
        scegli(0)
        Assert.Contains(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        ' TextBox21 is cleared so the last check proves invoice 1 was loaded again and not left
        ' over from the first load.
        Ui(Sub() My.Forms.zVisualFattura.TextBox21.Text = "")
        scegli(1)
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Assert.Equal("Primo", Ui(Function() My.Forms.zVisualFattura.TextBox21.Text))
    End Sub

End Class
