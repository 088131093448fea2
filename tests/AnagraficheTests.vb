' Drives the shop program's customer, warehouse, rental, sales, payment, mail, backup and tax-code
' forms end to end, using their own menus, buttons and controls, and calling private handlers by
' reflection where no control can be clicked. Each test seeds rows with Esegui, or with Server for
' the z forms after AvviaServer, then opens its form through Principale. It acts on the form
' inside Ui and checks the outcome through Valore queries, control text and the message texts that
' Messaggi returns, while Risposte supplies the answers to the program's questions. The My.Forms
' default instances and the database live on from test to test, so tests delete their own seed
' rows first, clean up in Finally blocks or call NuoviDatabase. The mail tests start the Smtp
' class, a local exim4 daemon, and read each delivered message back from its single mailbox file.
Imports System.IO
Imports System.Net.Sockets

''' <summary>Customers, warehouses, rentals, sales situations, mail, database export and import.</summary>
Public Class AnagraficheTest

    ' A user's click on a row of a grid: the current cell moves there, then the form's CellClick handler runs.
    Private Shared Sub Clic(f As Form, g As DataGridView, riga As Integer)
        ' Column 1 serves both as the current cell and in the event arguments, so a handler sees
        ' the same row whether it reads CurrentCell or e.RowIndex. The cell is moved first because
        ' on a real click the selection changes before CellClick fires.
        g.CurrentCell = g.Rows(riga).Cells(1)
        ' The handler is looked up by the pattern grid name plus _CellClick among the form's
        ' non-public instance methods. If a form has no such method, GetMethod returns Nothing and
        ' Invoke throws. An exception inside the handler reaches the test wrapped in a
        ' TargetInvocationException.
        f.GetType().GetMethod(g.Name & "_CellClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
            Invoke(f, {g, New DataGridViewCellEventArgs(1, riga)})
    End Sub

    ''' <summary>
    ''' Each call creates a new, empty folder under the temporary directory, named with the given
    ''' word and a 32-digit hexadecimal GUID. Exports from one run or test therefore never meet
    ''' files from another. The folder is not removed afterwards.
    ''' </summary>
    Private Shared Function Cartella2(nome As String) As String
        Dim d = Path.Combine(Path.GetTempPath(), "anagrafiche-" & nome & "-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>
    ''' Seeds three customers after removing any earlier rows with these four surnames. Neri is
    ''' included so the address-book import always finds Neri new. Bianchi and Verdi have a mail
    ''' address and a mobile number, Rossetti has neither, and the search, export, SMS and mail
    ''' tests depend on this split. Tel1 equals Tel2 for each.
    ''' </summary>
    Private Shared Sub Clienti()
        Esegui("DELETE FROM Anagrafica WHERE Cognome IN ('Bianchi','Verdi','Rossetti','Neri')")
        Esegui("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,CodiceFiscale,DomCitta,DomVia,Mail1,Tel1,Tel2,Cell1,Nota1) VALUES " &
               "('','Bianchi','Luca','','Bologna','Via Roma 1','luca@example.org','0511234','0511234','3331112222','nota b')," &
               "('','Verdi','Anna','','Modena','Via Po 2','anna@example.org','0517654','0517654','3334445555','nota v')," &
               "('','Rossetti','Gino','','Parma','Via Emilia 3','','0519999','0519999','','')")
    End Sub

    <Fact>
    Public Sub AnagraficaClienti_Cerca_Elimina()
        Pronto()
        Clienti()
        ' The customer list is opened through the main menu, as a user would, so the form's own
        ' loading has run before its controls are set.
        Ui(Sub() My.Forms.Principale.ClientiToolStripMenuItem1.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.AnagraficaClienti
               f.RadioButton2.Checked = True
               ' A lowercase fragment of the surname: finding Rossetti shows that the surname
               ' search matches part of the name regardless of case.
               f.TextBox1.Text = "ross"
               f.Button4.PerformClick()
           End Sub)
        ' Cells(2) of each listed row holds the surname. Expecting exactly one element also proves
        ' that Bianchi and Verdi are not listed.
        Assert.Equal({"Rossetti"}, Ui(Function() My.Forms.AnagraficaClienti.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(2).Value)).ToArray()))
        ' The notes search looks in Nota1..Nota4.
        Ui(Sub()
               Dim f = My.Forms.AnagraficaClienti
               f.RadioButton5.Checked = True
               f.TextBox1.Text = "nota v"
               f.Button4.PerformClick()
           End Sub)
        Assert.Equal({"Verdi"}, Ui(Function() My.Forms.AnagraficaClienti.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(2).Value)).ToArray()))
        Ui(Sub()
               Dim f = My.Forms.AnagraficaClienti
               f.RadioButton2.Checked = True
               f.TextBox1.Text = "ross"
               f.Button4.PerformClick()
               ' The surname search is repeated to bring Rossetti back as the only row, which is
               ' then made current, because the delete acts on the grid's current row.
               f.DataGridView1.CurrentCell = f.DataGridView1.Rows(0).Cells(2)
           End Sub)
        ' Messages gathered so far are taken here, so the exact-list assertion after the delete
        ' sees only the confirmation prompt.
        Messaggi()
        ' Yes answers that confirmation, so the delete goes ahead.
        Risposte(MsgBoxResult.Yes)
        Ui(Sub() My.Forms.AnagraficaClienti.Button3.PerformClick())
        ' Both this prompt and the log text below carry a doubled space before the name, so any
        ' change in how the name is built breaks these assertions.
        Assert.Equal({"Eliminare  Rossetti Gino ?"}, Messaggi().ToArray())
        Assert.Equal(0L, Valore("SELECT count(*) FROM Anagrafica WHERE Cognome='Rossetti'"))
        ' The LIKE pattern ends in %, so the log text matches whatever follows the closing
        ' parenthesis.
        Assert.Equal(1L, Valore("SELECT count(*) FROM Operazioni WHERE Testo LIKE 'Eliminato il cliente  (Rossetti Gino)%'"))
        ' With its only listed row deleted, the grid is expected to be refreshed to no rows.
        Assert.Equal(0, Ui(Function() My.Forms.AnagraficaClienti.DataGridView1.Rows.Count))
    End Sub

    <Fact>
    Public Sub AnagraficaClienti_Compleanni_E_NoteSenzaOccasionali()
        Pronto()
        ' Rows left by earlier runs of this test are removed, so each of the three names appears
        ' exactly once.
        Esegui("DELETE FROM Anagrafica WHERE Cognome LIKE 'Compleanno%'")
        ' CompleannoB's day and month are CompleannoA's swapped, so listing it on 5 March would
        ' mean the date was read the wrong way round. The occasional customer carries the searched
        ' note only in Nota2.
        Esegui("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,DataNascita,Nota1,Nota2) VALUES " &
               "('','CompleannoA','Ada','1980-03-05 00:00:00','nota festa',''),('','CompleannoB','Bea','1980-05-03 00:00:00','','')," &
               "('Cliente Occasionale','CompleannoOcc','','1970-01-01 00:00:00','','nota festa')")
        Ui(Sub() My.Forms.Principale.ClientiToolStripMenuItem1.PerformClick())
        ' A function rather than a value: each call reads the grid again after the latest search.
        Dim cognomi = Function() Ui(Function() My.Forms.AnagraficaClienti.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(2).Value)).ToArray())
        ' Born on 5 March: listed on 5 March, not on 3 May.
        Ui(Sub()
               Dim f = My.Forms.AnagraficaClienti
               f.RadioButton2.Checked = True
               f.TextBox1.Text = "Compleanno"
               ' Only day and month take part: the customer was born in another year and still
               ' matches.
               f.DateTimePicker1.Value = New Date(2026, 3, 5)
               f.Button7.PerformClick()
           End Sub)
        Assert.Equal({"CompleannoA"}, cognomi())
        ' The counter label uses the singular wording for one row.
        Assert.Equal("1 elemento trovato", Ui(Function() My.Forms.AnagraficaClienti.Label3.Text))
        ' Birthday search with the notes option.
        Ui(Sub()
               Dim f = My.Forms.AnagraficaClienti
               f.RadioButton5.Checked = True
               f.TextBox1.Text = "nota festa"
               ' Button7 runs the birthday search again, now limited by notes. CompleannoA has
               ' both the date and the note, CompleannoB has neither, so one row remains.
               f.Button7.PerformClick()
           End Sub)
        Assert.Equal({"CompleannoA"}, cognomi())
        ' The notes search leaves the occasional customer out.
        Ui(Sub() My.Forms.AnagraficaClienti.Button4.PerformClick())
        ' Button4 keeps the notes option and text set in the step before, so only the note decides
        ' here, not the date.
        Assert.Equal({"CompleannoA"}, cognomi())
    End Sub

    <Fact>
    Public Sub AnagraficaClienti_Insoluti_EsportaRubrica()
        ' New databases: no unpaid sale left by another test.
        NuoviDatabase()
        Pronto()
        Esegui("INSERT INTO Anagrafica (Cognome,Nome,Cell1) VALUES ('Moroso','Max','3330001111')")
        ' Pagato 0 with Insoluto -10 makes this sale unpaid. The customer's ID comes from a
        ' subquery on the surname just inserted.
        Esegui("INSERT INTO Servito (IDCliente,Pagato,Insoluto,ModPagamento,Data,Checkx) VALUES ((SELECT ID FROM Anagrafica WHERE Cognome='Moroso'),0,-10,'Contanti','2026-01-01 00:00:00','NO')")
        Dim d = Cartella2("insoluti")
        Ui(Sub() My.Forms.Principale.ClientiToolStripMenuItem1.PerformClick())
        ' The unpaid list leaves an empty company name as it is stored; the export still names the customer.
        Ui(Sub()
               Dim f = My.Forms.AnagraficaClienti
               ' Button6 lists the customers with unpaid sales before the address-book export
               ' runs.
               f.Button6.PerformClick()
               ' The folder is set before the dialog opens and the dialog is then confirmed with
               ' OK, so Rubrica.vcf lands in the new folder.
               f.FolderBrowserDialog1.SelectedPath = d
               NelDialogo("OK", Nothing, AddressOf f.Button19.PerformClick)
           End Sub)
        ' The vCard N line carries surname and first name together in its first field, followed by
        ' four empty fields.
        Assert.Contains("N:Moroso Max;;;;", IO.File.ReadAllText(IO.Path.Combine(d, "Rubrica.vcf")))
        ' An unpaid sale of a customer no longer on file is reported, not let out.
        Esegui("INSERT INTO Servito (IDCliente,Pagato,Insoluto,ModPagamento,Data,Checkx) VALUES (999999,0,-5,'Contanti','2026-01-01 00:00:00','NO')")
        Messaggi()
        Ui(Sub() My.Forms.AnagraficaClienti.Button6.PerformClick())
        ' Only the start of the message is checked; what follows depends on the error raised.
        Assert.Contains(Messaggi(), Function(x) x.StartsWith("Unexpected error"))
    End Sub

    <Fact>
    Public Sub AnagraficaClienti_Rubrica_EsportaImporta_ElencoPerSMS()
        ' New databases: the customer list is not one that another test left open.
        NuoviDatabase()
        Pronto()
        Clienti()
        Dim d = Cartella2("rubrica")
        Ui(Sub() My.Forms.Principale.ClientiToolStripMenuItem1.PerformClick())
        Ui(Sub()
               My.Forms.AnagraficaClienti.FolderBrowserDialog1.SelectedPath = d
               NelDialogo("OK", Nothing, AddressOf My.Forms.AnagraficaClienti.Button19.PerformClick)
           End Sub)
        Dim vcf = File.ReadAllText(Path.Combine(d, "Rubrica.vcf"))
        ' Only customers with a mobile number are written.
        Assert.Contains("N:Bianchi Luca;;;;", vcf)
        ' Verdi's mobile number is checked under the label CELLULARE, exactly as the export writes
        ' it.
        Assert.Contains("TEL;CELLULARE:3334445555", vcf)
        ' Rossetti has no mobile number, so neither its surname nor any of its data may appear.
        Assert.DoesNotContain("Rossetti", vcf)

        ' Import: a new contact is added, one whose number is already known is skipped.
        File.WriteAllText(Path.Combine(d, "imp.vcf"),
            "BEGIN:VCARD" & vbCrLf & "VERSION:3.0" & vbCrLf & "N:Neri;Paolo;;;" & vbCrLf & "FN:Paolo Neri" & vbCrLf & "TEL;type=CELL:3337778888" & vbCrLf & "END:VCARD" & vbCrLf &
            "BEGIN:VCARD" & vbCrLf & "VERSION:3.0" & vbCrLf & "N:Bianchi;Luca;;;" & vbCrLf & "FN:Luca Bianchi" & vbCrLf & "TEL;type=CELL:3331112222" & vbCrLf & "END:VCARD" & vbCrLf)
        Messaggi()
        ' Yes answers the question the import asks before it adds contacts.
        Risposte(MsgBoxResult.Yes)
        Ui(Sub()
               My.Forms.AnagraficaClienti.OpenFileDialog1.FileName = Path.Combine(d, "imp.vcf")
               ' The file name is set before the Open dialog is confirmed, so Button20 reads
               ' imp.vcf. Its cards use the type=CELL label rather than the one the export writes.
               NelDialogo("Open", Nothing, AddressOf My.Forms.AnagraficaClienti.Button20.PerformClick)
           End Sub)
        ' Paolo Neri is new. Bianchi's card carries 3331112222, a number Bianchi already has, so
        ' the count is 1, not 2.
        Assert.Contains("Importati 1 contatti dalla rubrica.", Messaggi())
        ' The number in the TEL line goes to Cell1, and the two fields of the N line become
        ' Cognome and Nome.
        Assert.Equal("3337778888", Valore("SELECT Cell1 FROM Anagrafica WHERE Cognome='Neri' AND Nome='Paolo'"))
        ' The skipped card adds no second Bianchi.
        Assert.Equal(1L, Valore("SELECT count(*) FROM Anagrafica WHERE Cognome='Bianchi'"))

        ' The list for SMS: one line a listed customer, each value under its header. Its button sits
        ' on a panel that the form keeps hidden, so its handler is called as the click would.
        Ui(Sub()
               Dim f = My.Forms.AnagraficaClienti
               f.FolderBrowserDialog2.SelectedPath = d
               ' The handler is invoked with the button as sender and empty arguments, as a click
               ' would pass them. It runs inside NelDialogo so the folder dialog it opens is
               ' confirmed with OK.
               NelDialogo("OK", Nothing, Sub() f.GetType().GetMethod("Button22_Click", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f, {f.Button22, EventArgs.Empty}))
           End Sub)
        ' Single fails unless the new folder holds exactly one Rubrica_ file. Despite the .xls
        ' extension, the file is read as plain lines of text.
        Dim righe = File.ReadAllLines(Directory.GetFiles(d, "Rubrica_*.xls").Single())
        ' Columns are tab-separated and the first line holds the headers. Each value is found by
        ' the index of its header, so the column order may change without breaking the test.
        Dim titoli = righe(0).Split(ChrW(9))
        ' Single also proves that Bianchi appears on one line only.
        Dim bianchi = righe.Single(Function(r) r.Contains("Bianchi")).Split(ChrW(9))
        Assert.Equal("Luca", bianchi(Array.IndexOf(titoli, "Nome")))
        Assert.Equal("3331112222", bianchi(Array.IndexOf(titoli, "Cellulare")))
        Assert.Equal("Via Roma 1", bianchi(Array.IndexOf(titoli, "Indirizzo")))
        Assert.Equal("Bologna", bianchi(Array.IndexOf(titoli, "Citta")))
        ' Telefono is taken from Tel1.
        Assert.Equal("0511234", bianchi(Array.IndexOf(titoli, "Telefono")))
        Assert.Equal("luca@example.org", bianchi(Array.IndexOf(titoli, "Email")))
        ' One header line plus one line per grid row: the file lists exactly the customers the
        ' grid shows.
        Assert.Equal(1 + Ui(Function() My.Forms.AnagraficaClienti.DataGridView1.Rows.Count), righe.Length)
    End Sub

    <Fact>
    Public Sub Magazzino_Modifica_Elimina_NonIlPrincipaleNeUnoPieno()
        Pronto()
        ' Two extra warehouses. The one named Magazzino, which the assertions below expect to
        ' exist already, is the main one.
        Esegui("INSERT INTO Magazzino (Nome,Citta,Via,N,Cap,Provincia,Stato,Tel,Fax,Cel,Mail,Nota1,Nota2,Nota3,Nota4) VALUES " &
               "('Deposito Nord','Milano','Via Torino','5','20100','MI','Italia','02123','','','','','','','')," &
               "('Deposito Sud','Napoli','Via Toledo','9','80100','NA','Italia','081123','','','','','','','')")
        ' A load of 5 units into Deposito Sud, with that warehouse at both ends, leaves it holding
        ' goods, so it cannot be deleted.
        Esegui("INSERT INTO Movimenti (Merce,Data,Tipologia,Quantita,Magazzino1,Magazzino2,Peso) SELECT 1,'2024-01-01 00:00:00','CARICO',5,ID,ID,'' FROM Magazzino WHERE Nome='Deposito Sud'")
        Ui(Sub() My.Forms.Principale.ModificaMagazzinoToolStripMenuItem.PerformClick())
        Risposte(MsgBoxResult.Yes)
        Ui(Sub()
               Dim f = My.Forms.ModMagazzino
               ' Choosing a warehouse fills the fields from its row; TextBox2 shows the city.
               f.ComboBox1.SelectedItem = "Deposito Nord"
               Assert.Equal("Milano", f.TextBox2.Text)
               f.TextBox1.Text = ""
               ' An empty name disables saving.
               Assert.False(f.Button1.Enabled)
               f.TextBox1.Text = "Deposito Monza"
               f.TextBox2.Text = "Monza"
               f.TextBox12.Text = "Merce ingombrante"
               ' Name, city and first note change together. The Yes queued above answers the save
               ' confirmation.
               f.Button1.PerformClick()
           End Sub)
        ' The concatenation checks city and note in one query, and finding the row by its new name
        ' shows the rename took effect too.
        Assert.Equal("Monza|Merce ingombrante", Valore("SELECT Citta || '|' || Nota1 FROM Magazzino WHERE Nome='Deposito Monza'"))

        Ui(Sub() My.Forms.Principale.CancellaMagazzinoToolStripMenuItem.PerformClick())
        Messaggi()
        ' The main warehouse and the one holding goods are each tried in turn. Both must be
        ' refused, each with its own message, in this order.
        For Each nome In {"Magazzino", "Deposito Sud"}
            Ui(Sub()
                   My.Forms.DelMagazzino.ComboBox1.SelectedItem = nome
                   My.Forms.DelMagazzino.Button1.PerformClick()
               End Sub)
        Next
        ' vbCr joins the two lines of the second message.
        Assert.Equal({"Questo magazzino è il magazzino principale e non può essere eliminato.",
                      "Impossibile eliminare il magazzino" & vbCr & "E' necessario svuotare il magazzino prima di poterlo eliminare"}, Messaggi().ToArray())
        Risposte(MsgBoxResult.Yes)
        Ui(Sub()
               My.Forms.DelMagazzino.ComboBox1.SelectedItem = "Deposito Monza"
               My.Forms.DelMagazzino.Button1.PerformClick()
           End Sub)
        ' Deposito Monza, the renamed and empty Deposito Nord, is gone. The other two remain,
        ' concatenated in ID order.
        Assert.Equal("Magazzino,Deposito Sud", Valore("SELECT group_concat(Nome) FROM (SELECT Nome FROM Magazzino ORDER BY ID)"))
    End Sub

    <Fact>
    Public Sub NoleggioProdotti_Carica_Modifica_Elimina()
        Pronto()
        ' Two rental points, among which the product form chooses in ComboBox1.
        Esegui("INSERT INTO NoleggioPunti (Denominazione,Telefono,Indirizzo) VALUES ('Punto Centro','051111','Via Roma 1'),('Punto Mare','0541222','Lungomare 5')")
        Ui(Sub() My.Forms.Principale.ProdottiPerNoleggioToolStripMenuItem.PerformClick())
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.NoleggioProdotti
               f.TextBox3.Text = "Bicicletta"
               ' Pressed with no identifier, the save is refused with the first expected message
               ' and nothing is stored.
               f.Button1.PerformClick()
               f.TextBox2.Text = "BIKE01"
               f.TextBox3.Text = "Bicicletta"
               f.TextBox1.Text = "AB123"
               f.TextBox12.Text = "Rosso"
               ' BIKE01 is saved without a point being chosen here; the join below expects it at
               ' Punto Centro.
               f.Button1.PerformClick()
               f.TextBox2.Text = "KAYAK7"
               f.TextBox3.Text = "Kayak"
               ' KAYAK7 is placed at the second point by name.
               f.ComboBox1.SelectedItem = "Punto Mare"
               f.Button1.PerformClick()
           End Sub)
        Assert.Equal({"Impossibile Caricare il Prodotto per il Noleggio con Identificativo Nullo!!!",
                      "Prodotto per il Noleggio BIKE01 Caricato!", "Prodotto per il Noleggio KAYAK7 Caricato!"}, Messaggi().ToArray())
        ' The join through IDPunto checks each product's point by name.
        Assert.Equal("BIKE01 Punto Centro,KAYAK7 Punto Mare", Valore("SELECT group_concat(p.Identificativo || ' ' || n.Denominazione) FROM NoleggioProdotti p JOIN NoleggioPunti n ON n.ID=p.IDPunto"))
        ' Two rows: the refused attempt added none.
        Assert.Equal(2, Ui(Function() My.Forms.NoleggioProdotti.DataGridView1.Rows.Count))

        ' Two Yes answers for the questions the modify action asks.
        Risposte(MsgBoxResult.Yes, MsgBoxResult.Yes)
        Ui(Sub()
               Dim f = My.Forms.NoleggioProdotti
               f.DataGridView1.CurrentCell = f.DataGridView1.Rows(0).Cells(1)
               ' Row 0 is expected to be BIKE01, since the new colour must land on that
               ' identifier.
               Clic(f, f.DataGridView1, 0)
               f.TextBox12.Text = "Blu"
               f.Button2.PerformClick()
           End Sub)
        Assert.Equal("Blu", Valore("SELECT Colore FROM NoleggioProdotti WHERE Identificativo='BIKE01'"))
        Risposte(MsgBoxResult.Yes, MsgBoxResult.Yes)
        Ui(Sub()
               Dim f = My.Forms.NoleggioProdotti
               f.DataGridView1.CurrentCell = f.DataGridView1.Rows(1).Cells(1)
               ' Row 1, KAYAK7, is made current and deleted with Button3; the two Yes answers
               ' above serve its questions.
               Clic(f, f.DataGridView1, 1)
               f.Button3.PerformClick()
           End Sub)
        ' Only BIKE01 is left in the table.
        Assert.Equal("BIKE01", Valore("SELECT group_concat(Identificativo) FROM NoleggioProdotti"))
        ' A slash in the identifier becomes an underscore in the picture's folder and file name.
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.NoleggioProdotti
               f.TextBox2.Text = "BICI/02"
               f.TextBox3.Text = "Bicicletta"
               f.TextBoxImg.Text = "foto.bmp"
               ' A blank 8 by 8 bitmap is set as the picture, with TextBoxImg giving its file name
               ' foto.bmp.
               f.PictureBoxImg.Image = New Drawing.Bitmap(8, 8)
               f.Button1.PerformClick()
           End Sub)
        Assert.Contains("Prodotto per il Noleggio BICI/02 Caricato!", Messaggi())
        ' The stored Immagine path ends with the identifier, its slash replaced, followed by the
        ' extension from the picture's name.
        Assert.EndsWith("BICI_02.bmp", CStr(Valore("SELECT Immagine FROM NoleggioProdotti WHERE Identificativo='BICI/02'")))
    End Sub

    <Fact>
    Public Sub SituazioneVendite_PerData_Cliente_Operatore_TotaliPerPagamento()
        Pronto()
        Clienti()
        ' An employee whose full name, Operatrice Giulia, the employee filter chooses below.
        Esegui("INSERT INTO Dipendenti (RagioneSociale,Cognome,Nome) VALUES ('','Operatrice','Giulia')")
        ' Today at midnight, in the text form the Data column holds, so a search over today's date
        ' finds these rows.
        Dim oggi = Date.Today.ToString("yyyy-MM-dd") & " 00:00:00"
        ' Ora holds only a time, set on the OLE Automation zero date. The totals use Prezzo, not
        ' PrezzoListino, so the Zaino counts 30, not 35. The Gomma row is dated long ago and stays
        ' out of today's situation.
        Esegui("INSERT INTO StatCli (IDCliente,CodBar,Descrizione,Prezzo,Data,Ora,Qta,CH,PAG,IDMerce,NomeCli,IDDipendente,NomeDip,PrezzoListino,MultiBC) VALUES " &
               "((SELECT ID FROM Anagrafica WHERE Cognome='Bianchi'),'111','Penna',2.5,'" & oggi & "','1899-12-30 10:00:00',3,'S','Contanti',1,'Bianchi Luca',(SELECT max(ID) FROM Dipendenti),'Operatrice Giulia',3,'')," &
               "((SELECT ID FROM Anagrafica WHERE Cognome='Verdi'),'222','Quaderno',4,'" & oggi & "','1899-12-30 11:00:00',2,'S','Carta',2,'Verdi Anna',(SELECT max(ID) FROM Dipendenti),'Operatrice Giulia',4,'')," &
               "((SELECT ID FROM Anagrafica WHERE Cognome='Verdi'),'333','Zaino',30,'" & oggi & "','1899-12-30 12:00:00',1,'S','Assegni',3,'Verdi Anna',1,'OPERATORE DEMO',35,'')," &
               "((SELECT ID FROM Anagrafica WHERE Cognome='Bianchi'),'444','Gomma',1,'2001-01-01 00:00:00','1899-12-30 12:00:00',1,'S','Contanti',4,'Bianchi Luca',1,'OPERATORE DEMO',1,'')")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem1.PerformClick())
        ' Each call presses Button4 to search again. It returns the row count, then the cash,
        ' cheque, card and total boxes, joined by spaces.
        Dim totali = Function() Ui(Function()
                                       Dim f = My.Forms.SituazioneVendite
                                       f.Button4.PerformClick()
                                       Return String.Join(" ", f.DataGridView1.Rows.Count, f.TextBox2.Text, f.TextBox3.Text, f.TextBox4.Text, f.TextBox1.Text)
                                   End Function)
        ' Cash 3 x 2,50, card 2 x 4, cheques 30: the totals count the quantities.
        Assert.Equal("3 7,5 30 8 45,5", totali())
        Ui(Sub()
               Dim f = My.Forms.SituazioneVendite
               f.ComboBoxNomeCli.SelectedItem = "Verdi Anna"
               f.CheckBoxCli.Checked = True
           End Sub)
        ' Only Verdi Anna: the Quaderno by card (8) and the Zaino by cheque (30), 38 in all, with
        ' no cash.
        Assert.Equal("2 0 30 8 38", totali())
        Ui(Sub()
               Dim f = My.Forms.SituazioneVendite
               f.CheckBoxCli.Checked = False
               f.ComboBoxNomeDip.SelectedItem = "Operatrice Giulia"
               f.CheckBoxDip.Checked = True
           End Sub)
        ' The customer filter is off and the employee filter on. Penna and Quaderno were sold by
        ' Operatrice Giulia, giving 7,5 in cash plus 8 by card; the Zaino's seller is someone
        ' else.
        Assert.Equal("2 7,5 0 8 15,5", totali())
    End Sub

    <Fact>
    Public Sub SituazionePagamenti_RinumeraUnPagamento()
        Pronto()
        ' Three payments of customer 1 in the current year, numbered 1 to 3: B1 and B2 paid, B3
        ' unpaid.
        Esegui("INSERT INTO Bollettini (CODBAR,IDCliente,Contenuto,Importo,NumPag,Pagato,Anno) VALUES ('B1',1,'Rata 1',100,1,'SI'," & Date.Today.Year & "),('B2',1,'Rata 2',50,2,'SI'," & Date.Today.Year & "),('B3',1,'Rata 3',70,3,'NO'," & Date.Today.Year & ")")
        Ui(Sub()
               My.Forms.SituazionePagamenti.MdiParent = My.Forms.Principale
               My.Forms.SituazionePagamenti.Show()
               ' CheckBox1 with Button4 lists the two paid payments.
               My.Forms.SituazionePagamenti.CheckBox1.Checked = True
               My.Forms.SituazionePagamenti.Button4.PerformClick()
           End Sub)
        ' Rows with an empty first cell, such as the grid's blank new row, are not counted.
        Assert.Equal(2, Ui(Function() My.Forms.SituazionePagamenti.DataGridView6.Rows.Cast(Of DataGridViewRow)().Count(Function(r) r.Cells(0).Value IsNot Nothing)))
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.SituazionePagamenti
               ' Row 1 is expected to be B2, as the query after the renumbering shows.
               f.DataGridView6.CurrentCell = f.DataGridView6.Rows(1).Cells(1)
               Clic(f, f.DataGridView6, 1)
               ' Number 1 already belongs to B1, so the change is refused and B2 keeps number 2.
               f.TextBox2.Text = "1"
               f.Button1.PerformClick()
           End Sub)
        Assert.Equal({"Il numero inserito risulta essere già assegnato ad un altro pagamento."}, Messaggi().ToArray())
        Risposte(MsgBoxResult.Yes)
        Ui(Sub()
               ' Number 9 is free, so with Yes to the confirmation B2 takes it.
               My.Forms.SituazionePagamenti.TextBox2.Text = "9"
               My.Forms.SituazionePagamenti.Button1.PerformClick()
           End Sub)
        Assert.Equal(9L, Valore("SELECT NumPag FROM Bollettini WHERE CODBAR='B2'"))
        ' A number beyond the Integer range changes nothing.
        Ui(Sub()
               Dim f = My.Forms.SituazionePagamenti
               ' B2 is made current again before the next change.
               Clic(f, f.DataGridView6, 1)
               ' 99999999999 is larger than 2147483647, the largest Integer.
               f.TextBox2.Text = "99999999999"
               f.Button1.PerformClick()
           End Sub)
        Assert.Equal(9L, Valore("SELECT NumPag FROM Bollettini WHERE CODBAR='B2'"))
    End Sub

    <Fact>
    Public Sub ArchivioSituazioni_ServitiDelGiornoETotale()
        Pronto()
        Clienti()
        Dim oggi = Date.Today.ToString("yyyy-MM-dd") & " 00:00:00"
        ' Two visits today, of 20 and 15.5, plus one of Verdi's long ago for 99 that must stay out
        ' of the total.
        Esegui("INSERT INTO Servito (IDCliente,Pagato,Insoluto,ModPagamento,Data,Note1,Note2,Note3,Note4,Checkx) VALUES " &
               "((SELECT ID FROM Anagrafica WHERE Cognome='Bianchi'),20,0,'Contanti','" & oggi & "','','','','','NO')," &
               "((SELECT ID FROM Anagrafica WHERE Cognome='Verdi'),15.5,0,'Carta','" & oggi & "','','','','','NO')," &
               "((SELECT ID FROM Anagrafica WHERE Cognome='Verdi'),99,0,'Carta','2001-01-01 00:00:00','','','','','NO')")
        ' The amount of a customer's visit is the sum of its lines of the day: quantity x price.
        Esegui("INSERT INTO ServiziOLD (Codice,Descrizione,Prezzo) VALUES ('T1','Taglio',10),('P1','Piega',15.5)")
        ' Lines are attached to visits by their Pagato amount. The 20 visit gets Taglio twice at
        ' 10 and the 15.5 visit one Piega at 15.5, so the day totals 20 + 15.5 = 35.50. max(ID)
        ' picks the newest service row of each code, since the same codes can be inserted again.
        Esegui("INSERT INTO StatisticheClienti (IDServito,IDCliente,IDServizio,IDProdotto,IDOperatore,IDPacchetto,Data,QTA,Checkx,IVA,Sconto) " &
               "SELECT s.ID,s.IDCliente,v.ID,'','1','','" & oggi & "',CASE v.Codice WHEN 'T1' THEN 2 ELSE 1 END,'NO',0,0 FROM Servito s JOIN ServiziOLD v " &
               "ON (v.Codice='T1' AND s.Pagato=20) OR (v.Codice='P1' AND s.Pagato=15.5) WHERE v.ID=(SELECT max(ID) FROM ServiziOLD WHERE Codice=v.Codice)")
        Ui(Sub()
               My.Forms.ArchivioSituazioni.MdiParent = My.Forms.Principale
               My.Forms.ArchivioSituazioni.Show()
               My.Forms.ArchivioSituazioni.Button4.PerformClick()
           End Sub)
        ' The total is shown with two decimals and a comma.
        Assert.Equal("35,50", Ui(Function() My.Forms.ArchivioSituazioni.TextBox1.Text))
        ' Names are sorted before comparing, so the grid's own order does not matter; the old
        ' visit adds no row.
        Assert.Equal({"Bianchi Luca", "Verdi Anna"}, Ui(Function() My.Forms.ArchivioSituazioni.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(1).Value)).OrderBy(Function(x) x).ToArray()))
    End Sub

    <Fact>
    Public Sub ArchivioSituazioni_RigaConScontoERicarico()
        Pronto()
        Dim oggi = Date.Today.ToString("yyyy-MM-dd") & " 00:00:00"
        ' Today's visits left by other tests are removed, so the total reflects this single line.
        Esegui("DELETE FROM Servito WHERE Data='" & oggi & "'")
        Esegui("DELETE FROM Anagrafica WHERE Cognome='Scontato'")
        Esegui("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome) VALUES ('','Scontato','Ugo')")
        Esegui("INSERT INTO Servito (IDCliente,Pagato,Insoluto,ModPagamento,Data,Note1,Note2,Note3,Note4,Checkx) VALUES " &
               "((SELECT ID FROM Anagrafica WHERE Cognome='Scontato'),10,0,'Contanti','" & oggi & "','','','','','NO')")
        Esegui("INSERT INTO ServiziOLD (Codice,Descrizione,Prezzo) VALUES ('S1','Colore',10)")
        ' Price 10, Sconto 20 and IVA 10 on one line: 10 - 2 + 10% of 2 = 8,20, as the detail grid shows.
        Esegui("INSERT INTO StatisticheClienti (IDServito,IDCliente,IDServizio,IDProdotto,IDOperatore,IDPacchetto,Data,QTA,Checkx,IVA,Sconto) " &
               "SELECT s.ID,s.IDCliente,(SELECT max(ID) FROM ServiziOLD WHERE Codice='S1'),'','1','','" & oggi & "',1,'NO',10,20 FROM Servito s " &
               "WHERE s.IDCliente=(SELECT ID FROM Anagrafica WHERE Cognome='Scontato')")
        ' The Finally removes this customer's visits even when an assertion fails, so later tests
        ' that sum today's visits do not see them.
        Try
            Ui(Sub()
                   My.Forms.ArchivioSituazioni.MdiParent = My.Forms.Principale
                   My.Forms.ArchivioSituazioni.Show()
                   My.Forms.ArchivioSituazioni.Button4.PerformClick()
               End Sub)
            Assert.Equal("8,20", Ui(Function() My.Forms.ArchivioSituazioni.TextBox1.Text))
            ' A click on the only visit row fills the detail grid with its lines.
            Ui(Sub() Clic(My.Forms.ArchivioSituazioni, My.Forms.ArchivioSituazioni.DataGridView1, 0))
            ' Column 4 of the first detail row holds the line amount. It is compared as a Double
            ' to six decimals because the cell holds a number, not formatted text.
            Assert.Equal(8.2, CDbl(Ui(Function() My.Forms.ArchivioSituazioni.DataGridView2.Item(4, 0).Value)), 6)
        Finally
            Esegui("DELETE FROM Servito WHERE IDCliente=(SELECT ID FROM Anagrafica WHERE Cognome='Scontato')")
        End Try
    End Sub

    <Fact>
    Public Sub ScriviMailM_MailAiClientiTramiteSMTP()
        Pronto()
        Clienti()
        ' Using stops the mail daemon even when an assertion fails.
        Using server = Smtp.Avvia()
            ' The SMTP row with ID 0 points the program at the local daemon, and DatiMail gives
            ' the shop's sender.
            Esegui("INSERT INTO SMTP (ID,SMTP) VALUES (0,'127.0.0.1')")
            Esegui("INSERT INTO DatiMail (ID,Mail,Nome) VALUES (0,'negozio@example.org','Negozio')")
            Ui(Sub()
                   Dim f = My.Forms.ScriviMailM
                   f.MdiParent = My.Forms.Principale
                   f.Show()
                   ' The sender box is emptied first, so the step that follows starts from a known
                   ' value.
                   f.TextBox2.Text = ""
               End Sub)
            ' Without a sender address nothing is sent.
            Messaggi()
            Ui(Sub()
                   Dim f = My.Forms.ScriviMailM
                   f.TextBox2.Text = "senza chiocciola"
                   ' The sender text has no @ sign.
                   f.CheckBox2.Checked = True
               End Sub)
            Invia()
            ' Messages are joined with |, so the phrase is found inside any one of them.
            Assert.Contains("non è conforme", String.Join("|", Messaggi()))
            Ui(Sub()
                   Dim f = My.Forms.ScriviMailM
                   f.TextBox2.Text = "negozio@example.org"
                   f.TextBox6.Text = "Saldi di fine anno"
                   f.TextBox3.Text = "Sconti del 20%"
               End Sub)
            Invia()
            ' Two mails: Bianchi and Verdi have an address, Rossetti has none.
            Assert.Contains("Inviate Correttamente tutte le 2 e-mail.", Messaggi())
            ' The mailbox holds every delivered message, and recipients and subject are checked in
            ' its raw text.
            Dim posta = server.Posta()
            Assert.Contains("luca@example.org", posta)
            Assert.Contains("anna@example.org", posta)
            Assert.Contains("Saldi di fine anno", posta)
        End Using
    End Sub

    ' ScriviMailM sends from its BackgroundWorker: press INVIA and wait for the worker to end.
    Private Shared Sub Invia()
        ' Only the click runs on the UI thread. The waiting below stays on the test thread, which
        ' leaves the UI thread free to run the worker's completion.
        Ui(Sub() My.Forms.ScriviMailM.Button1.PerformClick())
        ' The wait lasts up to 60 seconds, polling every 200 ms. If time runs out, the loop just
        ' ends and the assertions that follow report the failure.
        Dim limite = Date.Now.AddSeconds(60)
        ' IsBusy is read through Ui on each pass, because the worker belongs to the form.
        Do While Ui(Function() My.Forms.ScriviMailM.BackgroundWorker1.IsBusy) AndAlso Date.Now < limite
            Threading.Thread.Sleep(200)
        Loop
    End Sub

    <Fact>
    Public Sub Backup_CopiaConDataEOra_ImportDB_Sostituisce()
        Pronto()
        Clienti()
        Dim d = Cartella2("backup")
        ' Esporta in the main menu opens the Backup form.
        Ui(Sub() My.Forms.Principale.EsportaToolStripMenuItem.PerformClick())
        ' A cancelled folder choice copies nothing, not even into the folder chosen before.
        Messaggi()
        Ui(Sub()
               My.Forms.Backup.FolderBrowserDialog1.SelectedPath = d
               ' The folder is preset, but the dialog is answered with Cancel, so nothing may be
               ' copied there.
               NelDialogo("Cancel", Nothing, AddressOf My.Forms.Backup.Button1.PerformClick)
           End Sub)
        Assert.Empty(Directory.GetFiles(d))
        Assert.Contains("Operazione Annullata!" & Chr(13) & "I dati non sono stati copiati.", Messaggi())
        Ui(Sub()
               My.Forms.Backup.FolderBrowserDialog1.SelectedPath = d
               NelDialogo("OK", Nothing, AddressOf My.Forms.Backup.Button1.PerformClick)
           End Sub)
        ' Single proves that exactly one copy was written.
        Dim copia = Directory.GetFiles(d, "Database*.mdb").Single()
        ' Month, day, hour, minute and second have two digits each.
        Assert.Matches("Database" & Date.Today.ToString("yyyyMMdd") & "\d{6}\.mdb$", copia)
        ' The message names the chosen folder, the same path as d.
        Assert.Contains("I Dati sono stati copiati nella directory : " & d, Messaggi())

        ' Verdi is deleted after the copy was made, so only the import can bring it back.
        Esegui("DELETE FROM Anagrafica WHERE Cognome='Verdi'")
        Messaggi()
        ' Yes confirms that the current data is to be replaced.
        Risposte(MsgBoxResult.Yes)
        Ui(Sub() My.Forms.Principale.ImportaToolStripMenuItem.PerformClick())
        Ui(Sub()
               My.Forms.ImportDB.OpenFileDialog1.FileName = copia
               NelDialogo("Open", Nothing, AddressOf My.Forms.ImportDB.Button1.PerformClick)
           End Sub)
        Assert.Contains("I dati sono stati importati.", Messaggi())
        ' Exactly one Verdi: the import replaces the data rather than adding to it.
        Assert.Equal(1L, Valore("SELECT count(*) FROM Anagrafica WHERE Cognome='Verdi'"))
        ' The licence rows come with the file, and the checks run on them again.
        Assert.Equal("1", Ui(Function() My.Forms.Principale.TextDEMO.Text))
    End Sub

    <Fact>
    Public Sub ImportDB_TieneOgniCopia_LeImmaginiNonConfermate_LAmministratoreAttivo()
        Pronto()
        ' An inactive user stored before the only active one.
        Esegui("INSERT INTO Utente (ID,Nome,Cognome,[Password],Ruolo,Indirizzo,Telefono,Cellulare,Attivo) VALUES (0,'Paolo','Neri','pass2','Dipendente','-','-','-','NO')")
        ' A copy of the current database, taken after the inactive user was added, is the file
        ' that gets imported.
        Dim copia = Path.Combine(Cartella2("import"), "Database.mdb")
        File.Copy(Path.Combine(Cartella, "Database.mdb"), copia)
        ' An Item folder in the program folder holds one picture, showing whether the import
        ' replaces the shop's images.
        Dim immagini = Path.Combine(Cartella, "Item")
        Directory.CreateDirectory(immagini)
        File.WriteAllText(Path.Combine(immagini, "prova.jpg"), "x")
        ' Import copies already present are counted, so the check below holds whatever earlier
        ' runs left.
        Dim copie = Directory.GetFiles(Cartella, "Database*Import.mdb").Length
        Try
            ' A folder of images that is not confirmed leaves the shop's own.
            Messaggi()
            ' Three answers, used in the order the import asks its questions.
            Risposte(MsgBoxResult.Yes, MsgBoxResult.Ok, MsgBoxResult.Yes)
            Ui(Sub() My.Forms.Principale.ImportaToolStripMenuItem.PerformClick())
            Ui(Sub()
                   My.Forms.ImportDB.OpenFileDialog1.FileName = copia
                   My.Forms.ImportDB.FolderBrowserDialog1.SelectedPath = Cartella2("foto")
                   ' The outer NelDialogo confirms the folder dialog with OK and the inner one
                   ' confirms the file dialog with Open. The folder offered is a new, empty one.
                   NelDialogo("OK", Nothing, Sub() NelDialogo("Open", Nothing, AddressOf My.Forms.ImportDB.Button1.PerformClick))
               End Sub)
            Dim testi = Messaggi()
            Assert.Contains("I dati sono stati importati.", testi)
            ' No images are imported, and the shop's own picture is still in place.
            Assert.DoesNotContain("Importazione delle immagini completata.", testi)
            Assert.True(File.Exists(Path.Combine(immagini, "prova.jpg")))
            ' Row 1 of Utente2 is expected to hold Mario, the active user, rather than the
            ' inactive Paolo stored before him.
            Assert.Equal("Mario", Valore("SELECT Nome FROM Utente2 WHERE ID=1"))

            ' A second import on the same day keeps the copy made by the first.
            Threading.Thread.Sleep(1100)
            Risposte(MsgBoxResult.Yes)
            Ui(Sub() My.Forms.Principale.ImportaToolStripMenuItem.PerformClick())
            Ui(Sub()
                   My.Forms.ImportDB.OpenFileDialog1.FileName = copia
                   NelDialogo("Open", Nothing, AddressOf My.Forms.ImportDB.Button1.PerformClick)
               End Sub)
            Assert.Contains("I dati sono stati importati.", Messaggi())
            ' Two more import copies, one per import, both kept. The wait of just over a second
            ' before the second import gives its copy a name different from the first.
            Assert.Equal(copie + 2, Directory.GetFiles(Cartella, "Database*Import.mdb").Length)
        Finally
            ' Paolo is removed and every Item folder deleted even when an assertion fails, so
            ' later tests do not meet them.
            Esegui("DELETE FROM Utente WHERE Nome='Paolo'")
            For Each d In Directory.GetDirectories(Cartella, "Item*")
                Directory.Delete(d, True)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub NumerazioniDateContabilita_CambiaLaDataDiUnaFattura()
        Pronto()
        ' A past year, so these two invoices do not mix with any of the current year.
        Dim anno = 2001
        Esegui("INSERT INTO Fatture (Numero,Giorno,Mese,Anno,Numerazione) VALUES (1,5,3," & anno & ",' '),(2,10,3," & anno & ",' ')")
        ' Only invoice 1 gets a customer header. INSERT OR REPLACE lets the test run again over a
        ' row already there.
        Esegui("INSERT OR REPLACE INTO ClienteFattura (Fattura,RagSociale,Cognome,Nome,Intestazione) SELECT ID,'','Bianchi','Luca','P' FROM Fatture WHERE Numero=1 AND Anno=2001")
        Ui(Sub() My.Forms.Principale.NumerazioniDateToolStripMenuItem.PerformClick())
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.NumerazioniDateContabilità
               ' The year is chosen, Button2 loads its invoices, and Button1 is pressed with no
               ' row clicked, which is refused.
               f.NumericUpDown1.Value = anno
               f.Button2.PerformClick()
               f.Button1.PerformClick()
           End Sub)
        Assert.Equal({"Nessun elemento selezionato!"}, Messaggi().ToArray())
        ' Row 0 is invoice 2, which has no customer header; row 1 is invoice 1 with Bianchi Luca.
        Assert.Equal({"Nessun Dato", "Bianchi Luca"}, Ui(Function() My.Forms.NumerazioniDateContabilità.DataGridView4.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(6).Value)).ToArray()))
        ' Invoice 2 of 10 March moves to 12 March; a day that is no date is refused.
        Ui(Sub()
               Dim f = My.Forms.NumerazioniDateContabilità
               ' Row 0, invoice 2, is clicked to select it for the change.
               Clic(f, f.DataGridView4, 0)
               ' The day goes in TextBox3 and the month in TextBox2; 31 with month 2 makes no
               ' date.
               f.TextBox3.Text = "31"
               f.TextBox2.Text = "2"
               f.Button1.PerformClick()
           End Sub)
        Assert.Equal({"Le modifiche richieste non sono possibili."}, Messaggi().ToArray())
        Risposte(MsgBoxResult.Yes)
        Ui(Sub()
               Dim f = My.Forms.NumerazioniDateContabilità
               f.TextBox2.Text = "3"
               f.TextBox3.Text = "12"
               ' With month 3, day 12 and Yes to the confirmation, the change is saved.
               f.Button1.PerformClick()
           End Sub)
        ' Day and month are stored in separate columns.
        Assert.Equal("12/3", Valore("SELECT Giorno || '/' || Mese FROM Fatture WHERE Numero=2 AND Anno=2001"))
    End Sub

    <Fact>
    Public Sub Uscita_CartellaDelleImmaginiAnnullata_NonLeCopia()
        Pronto()
        ' A picture in the Item folder makes the exit ask whether to export the images.
        Dim immagini = Path.Combine(Cartella, "Item")
        Directory.CreateDirectory(immagini)
        File.WriteAllText(Path.Combine(immagini, "1.jpg"), "x")
        Dim d = Cartella2("immagini")
        Try
            Messaggi()
            ' Yes to quitting and Yes to exporting the images; the folder dialog is then
            ' cancelled.
            Risposte(MsgBoxResult.Yes, MsgBoxResult.Yes)
            Ui(Sub()
                   My.Forms.Principale.FolderBrowserDialog1.SelectedPath = d
                   NelDialogo("Cancel", Nothing, AddressOf My.Forms.Principale.ExitToolStripMenuItem.PerformClick)
               End Sub)
            Dim m = Messaggi()
            ' Take(2) checks only the first two questions, in order; other messages may follow.
            Assert.Equal({"Uscire dal programma?", "Si desidera esportare anche le immagini associate alla merce?"}, m.Take(2).ToArray())
            Assert.DoesNotContain("Esportazione delle immagini completata.", m)
            ' No subfolder was created in the preset folder.
            Assert.Empty(Directory.GetDirectories(d))
        Finally
            Directory.Delete(immagini, True)
            Directory.Delete(d, True)
            ' NuoviDatabase in the Finally gives later tests new databases once the exit path has
            ' run.
            NuoviDatabase()
        End Try
    End Sub

    <Fact>
    Public Sub CaclocaCodFisc_CalcolaEScriveNellaScheda()
        Pronto()
        ' The form lists the towns of the Comuni table the build fills.
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.CaclocaCodFisc
               f.MdiParent = My.Forms.Principale
               f.Show()
               ' Every field but the surname is set, so the first press must report missing data.
               f.ComboBox4.SelectedItem = "ROMA"
               f.ComboBox1.SelectedItem = "01"
               f.ComboBox2.SelectedItem = "01"
               f.ComboBox3.SelectedItem = "80"
               f.opzM.Checked = True
               f.txtNome.Text = "Mario"
               f.cmdCalcolaCF.PerformClick()
           End Sub)
        ' Without a surname the code box shows the missing-data text instead of a code.
        Assert.Equal("Dati mancanti", Ui(Function() My.Forms.CaclocaCodFisc.txtCF.Text))
        Ui(Sub()
               My.Forms.CaclocaCodFisc.txtCognome.Text = "Rossi"
               My.Forms.CaclocaCodFisc.cmdCalcolaCF.PerformClick()
           End Sub)
        ' RSS comes from the consonants of Rossi, MRA from Mario's consonants and then its first
        ' vowel, 80 from the year, A for January, and 01 for a man born on the 1st. The rest is
        ' the town code and the check character.
        Assert.Equal("RSSMRA80A01H501U", Ui(Function() My.Forms.CaclocaCodFisc.txtCF.Text))
        ' A woman: day plus 40; a name with four consonants takes the 1st, 3rd and 4th. The
        ' initials typed in TextBox1 narrow the list.
        Ui(Sub()
               Dim f = My.Forms.CaclocaCodFisc
               ' Typing the first letters narrows the town list so VENEZIA can be chosen.
               f.TextBox1.Text = "VENEZ"
               f.ComboBox4.SelectedItem = "VENEZIA"
               ' De Angelis gives DNG: the space is skipped and the surname takes its first three
               ' consonants.
               f.txtCognome.Text = "De Angelis"
               f.txtNome.Text = "Francesca"
               f.ComboBox1.SelectedItem = "25"
               f.ComboBox2.SelectedItem = "12"
               f.ComboBox3.SelectedItem = "99"
               f.opzF.Checked = True
               f.cmdCalcolaCF.PerformClick()
           End Sub)
        ' FNC comes from Francesca's consonants, 99 from the year, T for December, and 65 as 25 +
        ' 40. Substring(0, 15) leaves the check character out of the comparison.
        Assert.Equal("DNGFNC99T65L736", Ui(Function() My.Forms.CaclocaCodFisc.txtCF.Text).Substring(0, 15))
        ' None of these calculations raised a message box.
        Assert.Empty(Messaggi())
        ' Closing hands the code to the customer card being filled.
        Dim cf = Ui(Function() My.Forms.CaclocaCodFisc.txtCF.Text)
        ' Closing the form is what hands over the code, so txtCF is read first.
        Ui(Sub() My.Forms.CaclocaCodFisc.Close())
        Assert.Equal(cf, Ui(Function() My.Forms.InsCliente.TextBox4.Text))
        ' Every town is listed. A day the month lacks, or a filter that lists no town, gives no code.
        Ui(Sub()
               Dim f = My.Forms.CaclocaCodFisc
               f.MdiParent = My.Forms.Principale
               f.Show()
           End Sub)
        ' On reopening, the list shows every town again; the earlier VENEZ filter no longer
        ' applies.
        Assert.Contains("VENEZIA", Ui(Function() My.Forms.CaclocaCodFisc.ComboBox4.Items.Cast(Of Object)().Select(Function(x) CStr(x)).ToArray()))
        Ui(Sub()
               Dim f = My.Forms.CaclocaCodFisc
               f.ComboBox4.SelectedItem = "ROMA"
               f.txtCognome.Text = "Rossi"
               f.txtNome.Text = "Mario"
               ' There is no 30 February.
               f.ComboBox1.SelectedItem = "30"
               f.ComboBox2.SelectedItem = "02"
               f.ComboBox3.SelectedItem = "80"
               f.cmdCalcolaCF.PerformClick()
           End Sub)
        Assert.Equal("Dati mancanti", Ui(Function() My.Forms.CaclocaCodFisc.txtCF.Text))
        Ui(Sub()
               Dim f = My.Forms.CaclocaCodFisc
               f.ComboBox1.SelectedItem = "01"
               ' The day is valid again, but no town begins with ZZZZ, so none is chosen.
               f.TextBox1.Text = "ZZZZ"
               f.cmdCalcolaCF.PerformClick()
           End Sub)
        Assert.Equal("Dati mancanti", Ui(Function() My.Forms.CaclocaCodFisc.txtCF.Text))
        Ui(Sub() My.Forms.CaclocaCodFisc.Close())
    End Sub

    <Fact>
    Public Sub CaclocaCodFisc_ApertoDaOgniScheda()
        Pronto()
        Messaggi()
        ' Clienti > Nuovo opens InsCliente; no menu opens the other seven windows.
        Ui(Sub() My.Forms.Principale.ClientiToolStripMenuItem1.PerformClick())
        ' Button1 of the customer list opens InsCliente, the first card in the list below.
        Ui(Sub() My.Forms.AnagraficaClienti.Button1.PerformClick())
        ' Each entry is a function, so the default instance is fetched anew after the previous
        ' pass closed its form.
        Dim schede As Func(Of Form)() = {Function() My.Forms.InsCliente, Function() My.Forms.ModCliente, Function() My.Forms.InsDipendente, Function() My.Forms.ModDipendente,
                                         Function() My.Forms.InsFornitore, Function() My.Forms.ModFornitore, Function() My.Forms.InsRappresentante, Function() My.Forms.ModRappresentante}
        For Each scheda In schede
            Ui(Sub()
                   Dim f = scheda()
                   ' A hidden card is shown under the main window. The single-line If runs both
                   ' statements only when the card is not visible.
                   If Not f.Visible Then f.MdiParent = My.Forms.Principale : f.Show()
                   ' Controls finds the button by name among the card's direct children, so every
                   ' card needs Button1 and TextBox4 at top level.
                   DirectCast(f.Controls("Button1"), Button).PerformClick()
                   Dim c = My.Forms.CaclocaCodFisc
                   ' The card's name is the failure message, so a failing card names itself.
                   Assert.True(c.Visible, f.Name)
                   c.txtCognome.Text = "Esposito"
                   c.txtNome.Text = "Gennaro"
                   c.ComboBox1.SelectedItem = "15"
                   c.ComboBox2.SelectedItem = "06"
                   c.ComboBox3.SelectedItem = "75"
                   c.opzM.Checked = True
                   c.ComboBox4.SelectedItem = "NAPOLI"
                   c.cmdCalcolaCF.PerformClick()
                   Dim cf = c.txtCF.Text
                   c.Close()
                   ' SPS comes from Esposito, GNR from the first, third and fourth of Gennaro's
                   ' four consonants, 75 from the year, H for June, and 15 for a man born on the
                   ' 15th.
                   Assert.StartsWith("SPSGNR75H15F839", cf)
                   ' Closing the calculator writes the code into the card's TextBox4.
                   Assert.Equal(cf, f.Controls("TextBox4").Text)
                   f.Close()
               End Sub)
        Next
        Assert.Empty(Messaggi())
    End Sub

    <Fact>
    Public Sub ScriviMail2_MailAlFornitoreEOperazione()
        Pronto()
        ' INSERT OR REPLACE, because rows with ID 0 may already exist.
        Esegui("INSERT OR REPLACE INTO SMTP (ID,SMTP) VALUES (0,'127.0.0.1')")
        Esegui("INSERT OR REPLACE INTO DatiMail (ID,Mail,Nome) VALUES (0,'negozio@example.org','Negozio')")
        Esegui("INSERT INTO Fornitori (RagioneSociale,Cognome,Nome,Mail1) VALUES ('Carta srl','Neri','Ada','carta@example.org')")
        ' max(ID) gives the supplier just inserted.
        Dim id = Valore("SELECT max(ID) FROM Fornitori")
        Dim registro = "SELECT count(*) FROM Operazioni WHERE Testo='Inviata Mail a carta@example.org'"
        ' Log rows are counted first, so the checks below measure only what this test adds.
        Dim prima = CLng(Valore(registro))
        Try
            ' With no server on 127.0.0.1:25 the failed send is reported and nothing is logged.
            Messaggi()
            ' No daemon is listening yet, so this send fails.
            InviaAlFornitore(id)
            Assert.Contains(Messaggi(), Function(m) m.StartsWith("Errore durante l'invio della mail."))
            Assert.Equal(prima, Valore(registro))
            ' With the daemon running, the same order is sent again and arrives.
            Using server = Smtp.Avvia()
                InviaAlFornitore(id)
                Assert.Contains("Ordine di carta", server.Posta())
            End Using
            ' Messages from both sends are read together here, and the success text must be among
            ' them.
            Assert.Contains("L'e-mail è stata inoltrata al server.", Messaggi())
            ' Exactly one more log row: the failed send logged none.
            Assert.Equal(prima + 1, Valore(registro))
        Finally
            ' The rows with ID 0 are removed even after a failure.
            Esegui("DELETE FROM SMTP WHERE ID=0")
            Esegui("DELETE FROM DatiMail WHERE ID=0")
        End Try
    End Sub

    ' ScriviMail2 for the order of supplier id: it hides while its worker sends and closes when the worker ends.
    Private Shared Sub InviaAlFornitore(id As Object)
        Dim f = Ui(Function()
                       ' The order form's TextBox1 carries the supplier ID for which ScriviMail2
                       ' writes.
                       My.Forms.VisualOrdinazione.TextBox1.Text = CStr(id)
                       Dim m = My.Forms.ScriviMail2
                       m.MdiParent = My.Forms.Principale
                       m.Show()
                       m.TextBox6.Text = "Ordine di carta"
                       m.Button1.PerformClick()
                       ' The form itself is returned, so the wait can watch it after Ui has
                       ' returned.
                       Return m
                   End Function)
        ' The wait lasts up to 60 seconds, polling every 200 ms, for the form to be disposed,
        ' which marks the end of its sending. On timeout the assertions that follow fail instead.
        Dim limite = Date.Now.AddSeconds(60)
        Do While Not Ui(Function() f.IsDisposed) AndAlso Date.Now < limite
            Threading.Thread.Sleep(200)
        Loop
    End Sub

    <Fact>
    Public Sub zAnagraficaClienti_Compleanni_ClienteSenzaData_PerTessera()
        Pronto()
        ' From here on, seed rows go to the server database through Server, and the assertions
        ' read the z forms.
        AvviaServer()
        ' SenzaData has a NULL birth date, which the search must pass over without error.
        Server("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,DataNascita) VALUES ('','NatoA','Ada','1980-03-05'),('','SenzaData','Bea',NULL)")
        ' Card TS1 belongs to NatoA.
        Server("INSERT INTO TessereFidelity (Codice,IDCliente) SELECT 'TS1', ID FROM Anagrafica WHERE Cognome='NatoA'")
        Ui(Sub() My.Forms.Principale.ClientiToolStripMenuItem1.PerformClick())
        Dim cognomi = Function() Ui(Function() My.Forms.zAnagraficaClienti.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(2).Value)).ToArray())
        ' A customer with no birth date is passed over; the one born on 5 March is listed on 5 March.
        Ui(Sub()
               Dim f = My.Forms.zAnagraficaClienti
               f.RadioButton2.Checked = True
               ' With the surname option and an empty text, everyone born on the chosen day is
               ' listed.
               f.TextBox1.Text = ""
               f.DateTimePicker1.Value = New Date(2026, 3, 5)
               f.Button7.PerformClick()
           End Sub)
        Assert.Equal({"NatoA"}, cognomi())
        ' By card, the owner born on 5 March is listed on 5 March too.
        Ui(Sub()
               Dim f = My.Forms.zAnagraficaClienti
               ' The card option, with code TS1.
               f.RadioButton1.Checked = True
               f.TextBox1.Text = "TS1"
               f.Button7.PerformClick()
           End Sub)
        Assert.Equal({"NatoA"}, cognomi())
    End Sub

    <Fact>
    Public Sub zDatiMerce_SalvaERileggeLeEtichette()
        Pronto()
        AvviaServer()
        ' No row 1, and the counter of Table04 already past 1.
        Server("INSERT INTO Table04 (ID,CampoA1) VALUES (7,'x')")
        Server("DELETE FROM Table04")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem5.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.zDatiMerce
               f.TextBox1.Text = "Colore"
               ' The label is saved and the form closed, so the reopening below reads it back from
               ' the table.
               f.Button1.PerformClick()
               f.Close()
           End Sub)
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem5.PerformClick())
        Assert.Equal("Colore", Ui(Function() My.Forms.zDatiMerce.TextBox1.Text))
        ' Saving again updates that row instead of adding another.
        Ui(Sub() My.Forms.zDatiMerce.Button1.PerformClick())
        ' Still one row after the second save.
        Assert.Equal(1L, Convert.ToInt64(Server("SELECT count(*) FROM Table04")))
    End Sub

    <Fact>
    Public Sub zSchedaCliente_SituazioneDettagliataDellAbbonamento()
        Pronto()
        AvviaServer()
        Server("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,DataNascita) VALUES ('','Abbonata','Ada','1980-03-05')")
        Dim idc = Server("SELECT ID FROM Anagrafica WHERE Cognome='Abbonata'").ToString()
        ' Fixed ID 1 ties service, product, package and subscription together.
        Server("INSERT INTO ServiziOLD (ID,Codice,Descrizione,Prezzo) VALUES (1,'T1','Taglio',20)")
        Server("INSERT INTO Merce (ID,CODBAR,CODINT,Campo1) VALUES (1,'800','SH1','Shampoo')")
        ' A package of type DURATA lasting 6, covering service 1 and product 1, priced 99.
        Server("INSERT INTO Pacchetti (ID,Codice,Descrizione,Tipo,Durata,IDServizio1,NumeroS1,IDProdotto1,NumeroP1,Modo,Prezzo,Sconto) VALUES (1,'P1','Bellezza','DURATA',6,'1',0,'1',0,'ABBONAMENTO',99,0)")
        Server("INSERT INTO Abbonamenti (ID,IDPacchetto,IDCliente,DataInserimento,Prezzo) VALUES (1,1," & idc & ",CURDATE(),99)")
        ' Control rows for the service and the product, each with a start and an end date.
        Server("INSERT INTO ABBControlS (IDAbbonamento,IDPacchetto,IDServizio,IDCliente,Tipo,Data1,Data2,QTA,Modo,Sopnto,Usato,TEMP) VALUES (1,1,1," & idc & ",'DURATA','2026-01-01','2026-07-01',0,'ABBONAMENTO',0,0,0)")
        Server("INSERT INTO ABBControlP (IDAbbonamento,IDPacchetto,IDProdotto,IDCliente,Tipo,Data1,Data2,QTA,Modo,Sopnto,Usato,TEMP) VALUES (1,1,1," & idc & ",'DURATA','2026-01-01','2026-07-01',0,'ABBONAMENTO',0,0,0)")
        Ui(Sub() My.Forms.Principale.ClientiToolStripMenuItem1.PerformClick())
        Ui(Sub()
               Dim a = My.Forms.zAnagraficaClienti
               ' The customer's row is found by surname, whatever its position, and Button5 opens
               ' its card.
               a.DataGridView1.CurrentCell = a.DataGridView1.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(2).Value) = "Abbonata").Cells(2)
               a.Button5.PerformClick()
           End Sub)
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.zSchedaCliente
               ' Row 0 of the subscriptions grid is made current before Button12 shows its detail.
               f.DataGridView2.CurrentCell = f.DataGridView2.Rows(0).Cells(1)
               f.Button12.PerformClick()
           End Sub)
        Dim m = Messaggi()
        ' One message must name the service and the product, each followed by fino al, and the
        ' price.
        Assert.Contains(m, Function(x) x.Contains("Taglio fino al ") AndAlso x.Contains("Shampoo fino al ") AndAlso x.Contains("Prezzo €99"))
        ' The purchases search runs from 1 January to 30 June.
        Assert.Equal(New Date(2026, 6, 30), Ui(Function()
                                                  Dim f = My.Forms.zSchedaCliente
                                                  f.DateTimePicker8.Value = New Date(2026, 1, 1)
                                                  f.DateTimePicker7.Value = New Date(2026, 6, 30)
                                                  Return f.DateTimePicker7.Value.Date
                                              End Function))
    End Sub

    <Fact>
    Public Sub zSchedaCliente_AppuntamentoRimossoNonBloccaGliAltri()
        Pronto()
        AvviaServer()
        Server("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,DataNascita) VALUES ('','Appuntata','Eva','1980-03-05')")
        Dim idc = Server("SELECT ID FROM Anagrafica WHERE Cognome='Appuntata'").ToString()
        ' Two appointments of the customer on consecutive days; Orario holds the hour.
        Server("INSERT INTO Scadenzario (Data,Orario,Campo1,Datainserimento,Cliente) VALUES ('2026-12-20',10,'Taglio','2026-12-01'," & idc & "),('2026-12-21',11,'Piega','2026-12-02'," & idc & ")")
        Ui(Sub() My.Forms.Principale.ClientiToolStripMenuItem1.PerformClick())
        Ui(Sub()
               Dim a = My.Forms.zAnagraficaClienti
               a.DataGridView1.CurrentCell = a.DataGridView1.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(2).Value) = "Appuntata").Cells(2)
               a.Button5.PerformClick()
           End Sub)
        Messaggi()
        ' Another user removes the first appointment while the card is open.
        Server("DELETE FROM Scadenzario WHERE Campo1='Taglio'")
        ' The first click hits the row of the removed appointment; its messages are then taken,
        ' whatever they say.
        Ui(Sub() Clic(My.Forms.zSchedaCliente, My.Forms.zSchedaCliente.DataGridView4, 0))
        Messaggi()
        ' The second row must still load, with no unexpected error and its text shown in
        ' TextBox16.
        Ui(Sub() Clic(My.Forms.zSchedaCliente, My.Forms.zSchedaCliente.DataGridView4, 1))
        Assert.DoesNotContain(Messaggi(), Function(x) x.StartsWith("Unexpected error"))
        Assert.Equal("Piega", Ui(Function() My.Forms.zSchedaCliente.TextBox16.Text))
    End Sub

End Class

''' <summary>A Debian exim4 on 127.0.0.1:25 for one test, delivering every message into one file.</summary>
Friend Class Smtp
    Implements IDisposable

    ' ./test ends an exim that a run which died left behind, by this file.
    Private Const Pid As String = "/tmp/principale-test-exim.pid"
    ''' <summary>
    ''' Folder for this server's configuration, spool, logs and mailbox, new for each instance.
    ''' </summary>
    Private ReadOnly dir As String
    ''' <summary>
    ''' The daemon process, ended by Dispose.
    ''' </summary>
    Private ReadOnly demone As Process

    ''' <summary>
    ''' Private, so instances come only from Avvia. The port is tested first, so mail is never read
    ''' from some other server's delivery.
    ''' </summary>
    Private Sub New()
        If Risponde() Then Throw New InvalidOperationException("127.0.0.1:25 è già occupata da un altro server SMTP")
        dir = Path.Combine(Path.GetTempPath(), "smtp-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim cfg = Path.Combine(dir, "exim.conf")
        ' Every recipient is accepted, and a single accept router sends each message to an
        ' appendfile transport. That transport appends to mbox as user mail with mode 0666, and
        ' logs and spool stay in the same folder.
        File.WriteAllText(cfg, String.Join(vbLf,
            "primary_hostname = localhost", "daemon_smtp_ports = 25", "local_interfaces = 127.0.0.1",
            "pid_file_path = " & Pid,
            "exim_user = root", "exim_group = root", "never_users =",
            "spool_directory = " & dir & "/spool", "log_file_path = " & dir & "/%slog",
            "acl_smtp_rcpt = rcpt", "begin acl", "rcpt:", "  accept", "begin routers", "tutto:", "  driver = accept",
            "  transport = casella", "begin transports", "casella:", "  driver = appendfile", "  file = " & dir & "/mbox",
            "  user = mail", "  group = mail", "  mode = 0666", "begin retry", "* * F,1h,5m", ""))
        ' The folder is opened to every user, so the delivery, running as user mail, can create
        ' mbox there.
        Process.Start("chmod", "777 " & dir).WaitForExit()
        ' -bdf runs the daemon in the foreground, so this Process is the daemon itself, and -odi
        ' delivers each message during the SMTP session. -C names the configuration just written.
        demone = Process.Start(New ProcessStartInfo("/usr/sbin/exim4", "-C " & cfg & " -bdf -odi") With {.UseShellExecute = False})
        ' Up to 50 tries, 200 ms apart, about 10 seconds in all, for the port to answer. A daemon
        ' that exits early raises an error.
        For i = 1 To 50
            If demone.HasExited Then Throw New InvalidOperationException("exim4 non è partito su 127.0.0.1:25")
            If Risponde() Then Return
            Threading.Thread.Sleep(200)
        Next
    End Sub

    ''' <summary>
    ''' A successful connect means something is listening. A refused connect raises SocketException
    ''' and gives False.
    ''' </summary>
    Private Shared Function Risponde() As Boolean
        Try
            Using c As New TcpClient("127.0.0.1", 25)
                Return True
            End Using
        Catch ex As SocketException
            Return False
        End Try
    End Function

    Public Shared Function Avvia() As Smtp
        Return New Smtp()
    End Function

    ''' <summary>
    ''' Waits up to about 10 seconds for the first delivery to create mbox, then returns its whole
    ''' text. If nothing was delivered, it returns an empty string.
    ''' </summary>
    Public Function Posta() As String
        Dim f = Path.Combine(dir, "mbox")
        For i = 1 To 50
            If File.Exists(f) Then Return File.ReadAllText(f)
            Threading.Thread.Sleep(200)
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Kills the daemon if it is still running and waits for it to exit, so port 25 is free for the
    ''' next test. The temporary folder is left in place.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not demone.HasExited Then demone.Kill()
        demone.WaitForExit()
    End Sub

End Class
