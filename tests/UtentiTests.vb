' Drives the program's forms the way a user would, setting text boxes, pressing buttons and menu
' items, then checks the outcome in three places: the form controls, the rows of the local or
' server database, and the message texts returned by Messaggi. Local tests start with Fresco;
' server tests start with ModoServer, which switches to server mode, saves an administrator and
' flags the instance so Dispose rebuilds the databases afterwards. Answers to confirmation boxes
' are queued with Risposte before the click that asks for them. Messaggi is also called on its
' own, just to discard what earlier steps left behind. Grid picks go through Clic, which
' reproduces a row click, and Colonna reads a grid column back as strings. Tabella and Rinomina
' run one script against both the local and the z form of a table.
Imports System.IO
Imports System.Reflection

''' <summary>
''' The main window's own jobs, the user accounts and the operation log, the company data and the
''' tables of the documents (units, payment types, VAT exemption articles, services, protocol), in
''' local mode and, for the z twins, in server mode.
''' </summary>
Public Class UtentiTest
    Implements IDisposable

    ''' <summary>
    ''' Set only by ModoServer. xUnit builds a new instance of the class for each test, so the flag
    ''' covers just the test that entered server mode and tells Dispose to rebuild the databases
    ''' after it.
    ''' </summary>
    Private serverUsato As Boolean

    ' Each test starts from fresh databases with the administrator saved, whatever ran before it.
    Private Shared Sub Fresco()
        NuoviDatabase()
        Pronto()
    End Sub

    ' A user's click on a row of a grid: the current cell moves there, then the form's CellClick handler runs.
    Private Shared Sub Clic(f As Form, g As DataGridView, riga As Integer, Optional colonna As Integer = 0)
        ' Setting CurrentCell first keeps the grid's current row and the event's row the same, as
        ' a real click would.
        g.CurrentCell = g.Rows(riga).Cells(colonna)
        ' The handler is found by name (grid name plus _CellClick) among the non-public instance
        ' methods. A form without such a method makes GetMethod return Nothing and the Invoke call
        ' throw. The arguments are column first, then row, so a row of -1 stands for a header
        ' click.
        f.GetType().GetMethod(g.Name & "_CellClick", BindingFlags.Instance Or BindingFlags.NonPublic).
            Invoke(f, {g, New DataGridViewCellEventArgs(colonna, riga)})
    End Sub

    ''' <summary>
    ''' Reads column c of every data row as text. The grid's blank new-row placeholder is skipped,
    ''' so an editable grid adds no trailing entry. The order is the grid's display order, which the
    ''' tests compare as whole arrays.
    ''' </summary>
    Private Shared Function Colonna(g As DataGridView, c As Integer) As String()
        Return g.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells(c).Value)).ToArray()
    End Function

    ''' <summary>
    ''' Turns the single value of a count or MAX query on the local database into a Long, so it can
    ''' be compared with literals such as 1L.
    ''' </summary>
    Private Shared Function Conta(sql As String) As Long
        Return CLng(Valore(sql))
    End Function

    <Fact>
    Public Sub NuovoAccount_PoiModificaAccount()
        Fresco()
        ' ToolStripMenuItem49 opens the new-account form. The form is first filled with a
        ' confirmation that differs from the password.
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem49.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.InsUtente
               f.TextBox1.Text = "Luca"
               f.TextBox2.Text = "Verdi"
               f.TextBox3.Text = "pass2"
               f.TextBox4.Text = "pass3"
               f.ComboBox1.Text = "Dipendente"
               f.Button1.PerformClick()
           End Sub)
        ' The mismatch is reported in TextBox8, not in a message box, and no Utente row is
        ' written.
        Assert.Equal("Controllare la Password", Ui(Function() My.Forms.InsUtente.TextBox8.Text))
        Assert.Equal(0L, Conta("SELECT count(*) FROM Utente WHERE Nome='Luca'"))
        ' Only the two password boxes are corrected; the other fields keep what was typed. The
        ' save then stores the user as active with the chosen role.
        Ui(Sub()
               Dim f = My.Forms.InsUtente
               f.TextBox3.Text = "pass2"
               f.TextBox4.Text = "pass2"
               f.Button1.PerformClick()
           End Sub)
        Assert.Equal("Dipendente", Valore("SELECT Ruolo FROM Utente WHERE Nome='Luca' AND Cognome='Verdi' AND [Password]='pass2' AND Attivo='SI'"))
        ' The log row names the logged-in administrator as its author. The apostrophe of the log
        ' text is doubled inside the SQL literal.
        Assert.Equal(1L, Conta("SELECT count(*) FROM Operazioni WHERE Testo='Aggiunto l''Utente: Luca con il ruolo di Dipendente' AND Utente='Mario'"))

        ' ToolStripMenuItem50 opens the edit form. The user's data unlock only after Button2
        ' checks the password typed in TextBox9.
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem50.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.ModificaUtente
               f.ComboBox2.Text = "Luca"
               f.TextBox9.Text = "pass1"
               f.Button2.PerformClick()
           End Sub)
        ' A wrong password leaves the data closed.
        Assert.False(Ui(Function() My.Forms.ModificaUtente.TextBox1.Enabled))
        ' The combo is moved to another name and back because assigning the same text again raises
        ' no change event. Without it, the selection would not be reloaded before the second
        ' password check.
        Ui(Sub()
               Dim f = My.Forms.ModificaUtente
               f.ComboBox2.Text = "Mario"
               f.ComboBox2.Text = "Luca"
               f.TextBox9.Text = "pass2"
               f.Button2.PerformClick()
           End Sub)
        ' With the right password, the saved surname is loaded into TextBox2.
        Assert.Equal("Verdi", Ui(Function() My.Forms.ModificaUtente.TextBox2.Text))
        ' Name, phone and role change together. The row is then found by the new name and phone
        ' with the password unchanged, and the log text carries both the old and the new name.
        Ui(Sub()
               Dim f = My.Forms.ModificaUtente
               f.TextBox1.Text = "Luca B"
               f.TextBox6.Text = "0612345"
               f.ComboBox1.Text = "Collaboratore"
               f.Button1.PerformClick()
           End Sub)
        Assert.Equal("Dati Modificati", Ui(Function() My.Forms.ModificaUtente.TextBox8.Text))
        Assert.Equal("Collaboratore", Valore("SELECT Ruolo FROM Utente WHERE Nome='Luca B' AND Telefono='0612345' AND [Password]='pass2'"))
        Assert.Equal(1L, Conta("SELECT count(*) FROM Operazioni WHERE Testo='Modificato l''Utente: Luca in Luca B con il ruolo di Collaboratore' AND Utente='Mario'"))
        ' No message box was raised anywhere in the add and edit flow.
        Assert.Empty(Messaggi())

        ' Renaming the logged-in user with passwords that differ changes nothing, not even the session.
        Ui(Sub() My.Forms.ModificaUtente.Close())
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem50.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.ModificaUtente
               f.ComboBox2.Text = "Mario"
               f.TextBox9.Text = "pass1"
               f.Button2.PerformClick()
               ' The edit is tried in the same pass as the unlock, with a confirmation that
               ' differs from the password.
               f.TextBox1.Text = "Mario B"
               f.TextBox3.Text = "pass1"
               f.TextBox4.Text = "pass9"
               f.Button1.PerformClick()
           End Sub)
        ' The refused save empties the confirmation box. Utente2, whose ID 1 row holds the
        ' session's user, keeps the old name.
        Assert.Equal("", Ui(Function() My.Forms.ModificaUtente.TextBox4.Text))
        Assert.Equal("Mario", Valore("SELECT Nome FROM Utente2 WHERE ID=1"))
        Ui(Sub() My.Forms.ModificaUtente.Close())

        ' Another administrator added by the logged-in one leaves the session as it is, logged once.
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem49.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.InsUtente
               f.TextBox1.Text = "Anna"
               f.TextBox3.Text = "pass4"
               f.TextBox4.Text = "pass4"
               f.ComboBox1.Text = "Amministratore"
               f.Button1.PerformClick()
           End Sub)
        Assert.Empty(Messaggi())
        ' group_concat over Utente2 returning a single name shows the session table gained no row
        ' for the new administrator. TextBox6 of the main window still shows the user at work.
        Assert.Equal("Mario", Valore("SELECT group_concat(Nome) FROM Utente2"))
        Assert.Equal("Mario", Ui(Function() My.Forms.Principale.TextBox6.Text))
        Assert.Equal(1L, Conta("SELECT count(*) FROM Operazioni WHERE Testo='Aggiunto l''Utente: Anna con il ruolo di Amministratore' AND Utente='Mario'"))
    End Sub

    <Fact>
    Public Sub Disconnetti_ChiudeIMenu_AccediLiRiapre()
        Fresco()
        ' The Yes is queued before the click, so the confirmation asked by the disconnect item is
        ' answered at once.
        Risposte(MsgBoxResult.Yes)
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem48.PerformClick())
        ' After disconnecting, the customers menu is disabled and the operations archive item is
        ' hidden. ToolStripMenuItem47, the login item, stays enabled, and the disconnect is logged
        ' under the user who left.
        Assert.False(Ui(Function() My.Forms.Principale.ClientiToolStripMenuItem.Enabled))
        Assert.False(Ui(Function() My.Forms.Principale.ToolStripMenuItem53.Available))
        Assert.True(Ui(Function() My.Forms.Principale.ToolStripMenuItem47.Enabled))
        Assert.Equal(1L, Conta("SELECT count(*) FROM Operazioni WHERE Testo='L''Utente con username: Mario si è disconnesso' AND Utente='Mario'"))

        ' Logging back in through SelUtente makes the greeting the last message and re-enables the
        ' menus, the new-account item included.
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem47.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.SelUtente
               f.UsernameTextBox.Text = "Mario"
               f.PasswordTextBox.Text = "pass1"
               f.OK.PerformClick()
           End Sub)
        Assert.Equal("Benvenuto Mario", Messaggi().Last())
        Assert.True(Ui(Function() My.Forms.Principale.ClientiToolStripMenuItem.Enabled))
        Assert.True(Ui(Function() My.Forms.Principale.ToolStripMenuItem49.Available))
    End Sub

    <Fact>
    Public Sub ArchivioOperazioni_MostraIlGiornoScelto()
        Fresco()
        Dim prima As Date = Date.Today.AddDays(-2)
        ' An operation older than the install date means a damaged database: the install goes back too.
        Esegui("UPDATE DatiSoftware SET DataInstall='" & Date.Today.AddDays(-5).ToString("yyyy-MM-dd") & " 00:00:00'")
        ' The time '9:5' is stored as written, with no padding, and the grid shows it the same
        ' way.
        Esegui("INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & prima.ToString("yyyy-MM-dd") & " 00:00:00','9:5','Cassa chiusa','Mario')")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem53.PerformClick())
        ' The archive opens on today. Column 1 holds the texts, so the entry logged when the
        ' administrator was saved is listed and the older entry is not.
        Dim oggi = Ui(Function() Colonna(My.Forms.ArchivioOperazioni.DataGridView1, 1))
        Assert.Contains("Aggiunto l'Utente: Mario con il ruolo di Amministratore", oggi)
        Assert.DoesNotContain("Cassa chiusa", oggi)
        ' Changing the picker reloads the grid for that day. Column 0 joins the date as dd/MM/yyyy
        ' and the stored time with two spaces, a slash and two spaces, for example the day two
        ' back followed by '  /  9:5'.
        Ui(Sub() My.Forms.ArchivioOperazioni.DateTimePicker1.Value = prima)
        Assert.Equal({prima.ToString("dd/MM/yyyy") & "  /  9:5"}, Ui(Function() Colonna(My.Forms.ArchivioOperazioni.DataGridView1, 0)))
        Assert.Equal({"Cassa chiusa"}, Ui(Function() Colonna(My.Forms.ArchivioOperazioni.DataGridView1, 1)))
        Assert.Empty(Messaggi())
    End Sub

    <Fact>
    Public Sub Sfondo_Predefinito_Orologio()
        Fresco()
        ' The default background writes the base image name into Table19 under the code Sfondo. It
        ' also gives the main window the very Image object of PictureBox8 on ArcImg; Is compares
        ' references, so a copy would not pass.
        Ui(Sub() My.Forms.Principale.PredefinitoToolStripMenuItem.PerformClick())
        Assert.Equal("SfondoBase", Valore("SELECT CampoA1 FROM Table19 WHERE CODICE='Sfondo'"))
        Assert.True(Ui(Function() My.Forms.Principale.BackgroundImage Is My.Forms.ArcImg.PictureBox8.Image))
        Assert.Equal(1L, Conta("SELECT count(*) FROM Operazioni WHERE Testo='Selezionato lo Sfodno Predefinito'"))

        ' The first click turns the clock on. After a 1.5 second pause, its text must read as
        ' three two-digit fields separated by ' : '. A second click turns it off and restores the
        ' Orario label.
        Ui(Sub() My.Forms.Principale.ClockToolStripMenuItem.PerformClick())
        Threading.Thread.Sleep(1500)
        Assert.Matches("^\d\d : \d\d : \d\d$", Ui(Function() My.Forms.Principale.ClockToolStripMenuItem.Text))
        Ui(Sub() My.Forms.Principale.ClockToolStripMenuItem.PerformClick())
        Assert.Equal("Orario", Ui(Function() My.Forms.Principale.ClockToolStripMenuItem.Text))
    End Sub

    <Fact>
    Public Sub Informazioni_MostraLaDemo_ServerClientChiusoInDemo()
        Fresco()
        ' A later start: the one administrator logs in by itself and sees the Server/Client item.
        Avvia()
        ' The messages raised by the start are read and discarded, so the final empty check covers
        ' only the About window.
        Messaggi()
        ' ToolStripMenuItem56 opens About, whose boxes show the demo version prefix and the 60-day
        ' lock notice.
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem56.PerformClick())
        Assert.True(Ui(Function() My.Forms.About.Visible))
        Assert.StartsWith("Versione DEMO 6.", Ui(Function() My.Forms.About.TextBox2.Text))
        Assert.Equal("La versione DEMO si bloccherà tra 60 giorni.", Ui(Function() My.Forms.About.TextBox3.Text))
        ' In the demo the LAN mode cannot be switched (controllaSECliente).
        Assert.True(Ui(Function() My.Forms.Principale.ServerClientToolStripMenuItem.Available))
        Assert.False(Ui(Function() My.Forms.Principale.ServerClientToolStripMenuItem.Enabled))
        Assert.Empty(Messaggi())
    End Sub

    <Fact>
    Public Sub Exit_CopiaIlDatabaseInAutoBackup_EChiude()
        Fresco()
        ' Any AutoBackup folder left by an earlier run is removed first, so only the copy made by
        ' this exit can satisfy the file check.
        Dim cartellaBackup = Path.Combine(Cartella, "AutoBackup")
        If Directory.Exists(cartellaBackup) Then Directory.Delete(cartellaBackup, True)
        Dim p = Ui(Function() My.Forms.Principale)
        ' The Yes answers the exit confirmation, which must be the first message raised.
        Risposte(MsgBoxResult.Yes)
        Ui(Sub() p.ExitToolStripMenuItem.PerformClick())
        Assert.Equal("Uscire dal programma?", Messaggi().First())
        ' The copy is named by the four-digit year followed by the month without padding, so March
        ' gives the year, then 3, then .mdb. A length equal to Database.mdb is taken as the sign
        ' of a full copy.
        Dim copia = Path.Combine(cartellaBackup, Date.Today.Year & Date.Today.Month & ".mdb")
        Assert.True(File.Exists(copia))
        Assert.Equal(New FileInfo(Path.Combine(Cartella, "Database.mdb")).Length, New FileInfo(copia).Length)
        ' The main window ends either disposed or hidden. The databases are then rebuilt for the
        ' next test.
        Assert.True(Ui(Function() p.IsDisposed OrElse Not p.Visible))
        NuoviDatabase()
    End Sub

    <Fact>
    Public Sub DatiSocietari_SalvatiNelleQuattroTabelle_ConIlProgressivo()
        Fresco()
        ' The company form gets name, street, number, postcode, city, country, VAT number, tax
        ' code, and the progressive letter in TextBox15.
        Ui(Sub() My.Forms.Principale.DatiFatturazioneToolStripMenuItem.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.DatiFatt
               f.TextBox1.Text = "Bottega Rossi"
               f.TextBox2.Text = "Via Roma"
               f.TextBox3.Text = "10"
               f.TextBox4.Text = "00100"
               f.TextBox5.Text = "Roma (RM)"
               f.TextBox6.Text = "Italia"
               f.TextBox7.Text = "01234567890"
               f.TextBox9.Text = "RSSMRA80A01H501U"
               f.TextBox15.Text = "A"
               f.Button1.PerformClick()
           End Sub)
        ' A single message box confirms the save.
        Assert.Equal({"Dati salvati."}, Messaggi().ToArray())
        ' The same eight fields land in the ID 0 row of all four document tables. The || operator
        ' joins them with |, so one string compares them all per table.
        For Each t In {"DatiFatture", "DatiPreventivi", "DatiOrdinazione", "DatiDDT"}
            Assert.Equal("Bottega Rossi|Via Roma|10|00100|Roma (RM)|Italia|01234567890|RSSMRA80A01H501U", Valore("SELECT Nome||'|'||Via||'|'||N||'|'||CAP||'|'||Citta||'|'||Stato||'|'||Piva||'|'||CF FROM " & t & " WHERE ID=0"))
        Next
        ' The progressive letter is kept only in DatiFatture.
        Assert.Equal("A", Valore("SELECT ProgressivoInvio FROM DatiFatture"))
        ' The form reads the data back, the progressive letter too, and a change keeps it.
        Assert.Equal("A", Ui(Function() My.Forms.DatiFatt.TextBox15.Text))
        ' Changing only the street number and saving again updates every table, as DatiDDT shows,
        ' and keeps the letter the form read back.
        Ui(Sub()
               My.Forms.DatiFatt.TextBox3.Text = "12"
               My.Forms.DatiFatt.Button1.PerformClick()
           End Sub)
        Assert.Equal("12|A", Valore("SELECT N||'|'||ProgressivoInvio FROM DatiFatture"))
        Assert.Equal("12", Valore("SELECT N FROM DatiDDT"))
        ' After both saves there is exactly one log row with this text, credited to the logged-in
        ' administrator.
        Assert.Equal(1L, Conta("SELECT count(*) FROM Operazioni WHERE Testo='Modificati i Dati del Rivenditore' AND Utente='Mario'"))
    End Sub

    ' Units and payment types: the same form twice (Salva Nuova, Modifica, Elimina).
    Private Shared Sub Tabella(voce As ToolStripMenuItem, f As Func(Of Form), nomi As String(), salvata As String, presente As String)
        ' c looks up a control by name on the form the factory returns at each call, searching
        ' child containers too. (0) takes the first match and throws when none exists, so the
        ' local and z forms must share these control names.
        Dim c = Function(nome As String) f().Controls.Find(nome, True)(0)
        ' elenco reads column 0 of the form's DataGridView1 as the list of saved names.
        Dim elenco = Function() Colonna(CType(c("DataGridView1"), DataGridView), 0)
        Ui(Sub() voce.PerformClick())
        ' The first name is saved twice, so the expected messages are two saves and then the
        ' duplicate notice, and the list keeps two names. With PZ, KG, PZ that gives PZ and KG.
        For Each n In {nomi(0), nomi(1), nomi(0)}
            Ui(Sub()
                   c("TextBox2").Text = n
                   CType(c("Button3"), Button).PerformClick()
               End Sub)
        Next
        Assert.Equal({salvata, salvata, presente}, Messaggi().ToArray())
        Assert.Equal({nomi(0), nomi(1)}, Ui(elenco))
        ' Row 1, the second name, is picked and renamed through Button2 to the third name. With
        ' PZ, KG, LT the list becomes PZ and LT.
        Ui(Sub()
               Clic(f(), CType(c("DataGridView1"), DataGridView), 1)
               c("TextBox2").Text = nomi(2)
               CType(c("Button2"), Button).PerformClick()
           End Sub)
        Assert.Equal({nomi(0), nomi(2)}, Ui(elenco))
        ' The rename's messages are discarded. A Yes is then queued for the confirmation that
        ' Button1 raises on row 0, leaving only the third name in the list.
        Messaggi()
        Risposte(MsgBoxResult.Yes)
        Ui(Sub()
               Clic(f(), CType(c("DataGridView1"), DataGridView), 0)
               CType(c("Button1"), Button).PerformClick()
           End Sub)
        Assert.Equal({nomi(2)}, Ui(elenco))
        Messaggi()
    End Sub

    <Fact>
    Public Sub Misure_InserisciModificaElimina()
        Fresco()
        ' The menu item is read on the form side and passed in. The form is passed as a factory,
        ' so Tabella resolves GestMisura each time it needs it.
        Tabella(Ui(Function() My.Forms.Principale.MisureToolStripMenuItem1), Function() My.Forms.GestMisura, {"PZ", "KG", "LT"},
                "Unità di misura salvata.", "L'unità di misura è già presente.")
        Assert.Equal("LT", Valore("SELECT group_concat(Nome) FROM Misura"))
    End Sub

    <Fact>
    Public Sub TipiDiPagamento_InserisciModificaElimina()
        Fresco()
        Tabella(Ui(Function() My.Forms.Principale.TipoPagamentoToolStripMenuItem), Function() My.Forms.GestPagamento, {"Contanti", "Bonifico 30 gg", "Bonifico 60 gg"},
                "Pagamento salvato.", "Il pagamento è già presente.")
        Assert.Equal("Bonifico 60 gg", Valore("SELECT group_concat(Nome) FROM Pagamento"))
    End Sub

    <Fact>
    Public Sub ArticoliIvaEsente_InserisciModificaElimina()
        Fresco()
        Ui(Sub() My.Forms.Principale.ArtIvaToolStripMenuItem.PerformClick())
        ' The third pair repeats the first code with a different description. Because only the
        ' code matches, the refusal shows the duplicate check looks at the code.
        For Each a In {({"Art.10", "Esente art. 10"}), ({"Art.15", "Escluso art. 15"}), ({"Art.10", "doppio"})}
            Ui(Sub()
                   Dim f = My.Forms.GestArtIva
                   f.TextBox2.Text = a(0)
                   f.TextBox3.Text = a(1)
                   f.Button3.PerformClick()
               End Sub)
        Next
        Assert.Equal({"Art. salvato.", "Art. salvato.", "L'Art. è già presente."}, Messaggi().ToArray())
        ' The last article of the list can be chosen too.
        Ui(Sub()
               Dim f = My.Forms.GestArtIva
               Clic(f, f.DataGridView1, 1)
               ' Both the code and the description of the picked row are replaced. The row is then
               ' found in ARTIVA under the new code with the new text.
               f.TextBox2.Text = "Art.15 c.1"
               f.TextBox3.Text = "Escluso art. 15 c. 1"
               f.Button2.PerformClick()
           End Sub)
        Assert.Equal("Escluso art. 15 c. 1", Valore("SELECT CONTENUTO FROM ARTIVA WHERE ARTIVA='Art.15 c.1'"))
        ' Deleting row 0 with a queued Yes leaves the renamed article as the only row in both the
        ' grid and the table.
        Risposte(MsgBoxResult.Yes)
        Ui(Sub()
               Dim f = My.Forms.GestArtIva
               Clic(f, f.DataGridView1, 0)
               f.Button1.PerformClick()
           End Sub)
        Assert.Equal({"Art.15 c.1"}, Ui(Function() Colonna(My.Forms.GestArtIva.DataGridView1, 0)))
        Assert.Equal(1L, Conta("SELECT count(*) FROM ARTIVA"))
    End Sub

    <Fact>
    Public Sub ListinoServizi_CodiciProgressivi_IvaCalcolata()
        Fresco()
        ' Salone > Servizi: the Salone menu is shown only on one machine serial, the item itself answers.
        Ui(Sub() My.Forms.Principale.TipoContattoToolStripMenuItem1.PerformClick())
        ' Prices take a comma as the decimal separator: 12,50 is stored as 12.5 and 8 as 8.0. The
        ' third entry repeats a description and is refused.
        For Each s In {({"Taglio", "12,50"}), ({"Piega", "8"}), ({"Taglio", "1"})}
            Ui(Sub()
                   Dim f = My.Forms.GestServizi
                   f.TextBox5.Text = s(0)
                   f.TextBox6.Text = s(1)
                   f.Button3.PerformClick()
               End Sub)
        Next
        Assert.Equal({"Servizio Salvato.", "Servizio Salvato.", "Servizio già presente."}, Messaggi().ToArray())
        ' Codes are ten zero-padded digits given in order of insertion, 0000000001 then
        ' 0000000002. The inner ORDER BY ID fixes the order group_concat sees.
        Assert.Equal("0000000001|Taglio|12.5;0000000002|Piega|8.0", Valore("SELECT group_concat(Codice||'|'||Descrizione||'|'||Prezzo,';') FROM (SELECT * FROM Servizi ORDER BY ID)"))
        ' ServiziOLD holds two rows, matching the two stored services and not the refused one.
        Assert.Equal(2L, Conta("SELECT count(*) FROM ServiziOLD"))
        ' Calcola iva: 10 plus 22% (IVA4, the rate the form starts on).
        Ui(Sub()
               Dim f = My.Forms.GestServizi
               f.TextBox6.Text = "10"
               f.Button4.PerformClick()
           End Sub)
        ' 10 × 1.22 = 12.2, written back into the price box with a comma.
        Assert.Equal("12,2", Ui(Function() My.Forms.GestServizi.TextBox6.Text))
        Ui(Sub()
               Dim f = My.Forms.GestServizi
               ' Row 0 is picked through column 1. Modifica keeps the code 0000000001, replaces
               ' the description and price, and leaves no row with the old description.
               Clic(f, f.DataGridView1, 0, 1)
               f.TextBox5.Text = "Taglio donna"
               f.TextBox6.Text = "15"
               f.Button2.PerformClick()
           End Sub)
        Assert.Equal("0000000001|15.0", Valore("SELECT Codice||'|'||Prezzo FROM Servizi WHERE Descrizione='Taglio donna'"))
        Assert.Equal(0L, Conta("SELECT count(*) FROM Servizi WHERE Descrizione='Taglio'"))
        Messaggi()
        ' A queued Yes answers the delete confirmation. One service remains, and the deletion is
        ' logged once.
        Risposte(MsgBoxResult.Yes)
        Ui(Sub()
               Dim f = My.Forms.GestServizi
               Clic(f, f.DataGridView1, 0, 1)
               f.Button1.PerformClick()
           End Sub)
        Assert.Equal(1L, Conta("SELECT count(*) FROM Servizi"))
        Assert.Equal(1L, Conta("SELECT count(*) FROM Operazioni WHERE Testo LIKE 'Eliminato il servizio :%'"))
    End Sub

    <Fact>
    Public Sub ListinoServizi_PrezzoErrato_NonPerdeIlServizio_CodiceDopoUnaModifica()
        Fresco()
        Ui(Sub() My.Forms.Principale.TipoContattoToolStripMenuItem1.PerformClick())
        ' A click on the header of the empty list selects nothing.
        Ui(Sub()
               Dim f = My.Forms.GestServizi
               f.GetType().GetMethod("DataGridView1_CellClick", BindingFlags.Instance Or BindingFlags.NonPublic).
                   Invoke(f, {f.DataGridView1, New DataGridViewCellEventArgs(1, -1)})
           End Sub)
        ' Button1, Elimina, stays disabled because a row index of -1 picks nothing.
        Assert.False(Ui(Function() My.Forms.GestServizi.Button1.Enabled))
        ' A price of a lone comma is no number: Salva reports it and stores nothing.
        For Each s In {({"Taglio", "10"}), ({"Piega", "8"}), ({"Taglio", "1"}), ({"Colore", ","})}
            Ui(Sub()
                   Dim f = My.Forms.GestServizi
                   f.TextBox5.Text = s(0)
                   f.TextBox6.Text = s(1)
                   f.Button3.PerformClick()
               End Sub)
        Next
        ' The first three outcomes match the previous test. The fourth message is the error from
        ' the unreadable price, and the table and the log show nothing was stored for it.
        Dim m = Messaggi()
        Assert.Equal({"Servizio Salvato.", "Servizio Salvato.", "Servizio già presente."}, m.Take(3).ToArray())
        Assert.StartsWith("Unexpected error", m(3))
        Assert.Equal(0L, Conta("SELECT count(*) FROM Servizi WHERE Descrizione='Colore'"))
        ' Only the two services stored are logged as inserted.
        Assert.Equal(2L, Conta("SELECT count(*) FROM Operazioni WHERE Testo LIKE 'Inserito nuovo servizio :%'"))
        ' Modifica with that price keeps the service it would have replaced.
        Ui(Sub()
               Dim f = My.Forms.GestServizi
               Clic(f, f.DataGridView1, 0, 1)
               f.TextBox5.Text = "Taglio donna"
               f.TextBox6.Text = ","
               f.Button2.PerformClick()
           End Sub)
        ' The error is the only message, and the list read in ID order is the same as before the
        ' attempt.
        Assert.StartsWith("Unexpected error", Messaggi().Single())
        Assert.Equal("0000000001|Taglio|10.0;0000000002|Piega|8.0", Valore("SELECT group_concat(Codice||'|'||Descrizione||'|'||Prezzo,';') FROM (SELECT * FROM Servizi ORDER BY ID)"))
        ' After a change the first service is the last row, yet a new one takes the next code.
        Ui(Sub()
               Dim f = My.Forms.GestServizi
               ' A valid Modifica moves the renamed service to the end in ID order while it keeps
               ' 0000000001. The new service then gets 0000000003, not the last row's code plus
               ' one, which would repeat 0000000002.
               Clic(f, f.DataGridView1, 0, 1)
               f.TextBox5.Text = "Taglio donna"
               f.TextBox6.Text = "15"
               f.Button2.PerformClick()
               f.TextBox5.Text = "Colore"
               f.TextBox6.Text = "20"
               f.Button3.PerformClick()
           End Sub)
        Assert.Equal("0000000002|Piega;0000000001|Taglio donna;0000000003|Colore", Valore("SELECT group_concat(Codice||'|'||Descrizione,';') FROM (SELECT * FROM Servizi ORDER BY ID)"))
        ' Elimina deletes the row chosen, then waits for another choice.
        Messaggi()
        Risposte(MsgBoxResult.Yes)
        ' Row 0 in ID order is now the second service. Button1 is pressed twice with one Yes
        ' queued, and a single confirmation appears because the first delete leaves nothing
        ' picked. Two services remain.
        Ui(Sub()
               Dim f = My.Forms.GestServizi
               Clic(f, f.DataGridView1, 0, 1)
               f.Button1.PerformClick()
               f.Button1.PerformClick()
           End Sub)
        Assert.Equal({"Eliminare il servizio Piega (0000000002) ?"}, Messaggi().ToArray())
        Assert.Equal(2L, Conta("SELECT count(*) FROM Servizi"))
    End Sub

    <Fact>
    Public Sub ArticoliIvaEsente_TabellaVuota_CodicePresente_ArticoloTolto()
        Fresco()
        Ui(Sub() My.Forms.Principale.ArtIvaToolStripMenuItem.PerformClick())
        ' On an empty table a header click selects nothing and Salva Nuovo waits for a code.
        Ui(Sub()
               Dim f = My.Forms.GestArtIva
               f.GetType().GetMethod("DataGridView1_CellClick", BindingFlags.Instance Or BindingFlags.NonPublic).
                   Invoke(f, {f.DataGridView1, New DataGridViewCellEventArgs(0, -1)})
               f.TextBox3.Text = "Esente"
               f.Button3.PerformClick()
           End Sub)
        ' Neither the header click nor a description without a code writes anything to ARTIVA.
        Assert.Equal(0L, Conta("SELECT count(*) FROM ARTIVA"))
        For Each a In {"Art.10", "Art.15"}
            Ui(Sub()
                   Dim f = My.Forms.GestArtIva
                   f.TextBox2.Text = a
                   f.TextBox3.Text = "Esente"
                   f.Button3.PerformClick()
               End Sub)
        Next
        Messaggi()
        ' A code cannot become one already present.
        Ui(Sub()
               Dim f = My.Forms.GestArtIva
               Clic(f, f.DataGridView1, 1)
               f.TextBox2.Text = "Art.10"
               f.Button2.PerformClick()
           End Sub)
        ' Renaming row 1 onto the other code raises the duplicate notice, and the grid still lists
        ' both codes in order.
        Assert.Equal({"L'Art. è già presente."}, Messaggi().ToArray())
        Assert.Equal({"Art.10", "Art.15"}, Ui(Function() Colonna(My.Forms.GestArtIva.DataGridView1, 0)))
        ' An article deleted meanwhile (from another workstation) is chosen with no text.
        Esegui("DELETE FROM ARTIVA")
        Ui(Sub()
               Dim f = My.Forms.GestArtIva
               Clic(f, f.DataGridView1, 0)
           End Sub)
        ' TextBox1 takes the code from the grid row, while TextBox3 stays empty since no row with
        ' that code remains in the table.
        Assert.Equal({"Art.10", ""}, Ui(Function() {My.Forms.GestArtIva.TextBox1.Text, My.Forms.GestArtIva.TextBox3.Text}))
    End Sub

    <Fact>
    Public Sub Misure_Pagamenti_NonRinominaSuUnNomePresente()
        Fresco()
        Rinomina(Ui(Function() My.Forms.Principale.MisureToolStripMenuItem1), Function() My.Forms.GestMisura, "PZ", "KG", "L'unità di misura è già presente.")
        Rinomina(Ui(Function() My.Forms.Principale.TipoPagamentoToolStripMenuItem), Function() My.Forms.GestPagamento, "Contanti", "Bonifico", "Il pagamento è già presente.")
    End Sub

    ' Saves two names, then renames the second to the first: refused, both stay listed.
    Private Shared Sub Rinomina(voce As ToolStripMenuItem, f As Func(Of Form), primo As String, secondo As String, presente As String)
        ' Same lookup by control name as in Tabella, resolved on the form the factory returns.
        Dim c = Function(nome As String) f().Controls.Find(nome, True)(0)
        Ui(Sub() voce.PerformClick())
        For Each n In {primo, secondo}
            Ui(Sub()
                   c("TextBox2").Text = n
                   CType(c("Button3"), Button).PerformClick()
               End Sub)
        Next
        ' The messages of the two saves are discarded, so the check sees only the rename's answer.
        Messaggi()
        Ui(Sub()
               ' Row 1 holds the second name. Renaming it to the first raises the duplicate
               ' notice, and the grid keeps both names in their order.
               Clic(f(), CType(c("DataGridView1"), DataGridView), 1)
               c("TextBox2").Text = primo
               CType(c("Button2"), Button).PerformClick()
           End Sub)
        Assert.Equal({presente}, Messaggi().ToArray())
        Assert.Equal({primo, secondo}, Ui(Function() Colonna(CType(c("DataGridView1"), DataGridView), 0)))
    End Sub

    <Fact>
    Public Sub Server_Misure_Pagamenti_ArticoliIva_NonRinominaSuUnNomePresente()
        ' Server mode on a new local database. The z forms of units and payments must refuse the
        ' same rename.
        ModoServer()
        Rinomina(Ui(Function() My.Forms.Principale.MisureToolStripMenuItem1), Function() My.Forms.zGestMisura, "PZ", "KG", "L'unità di misura è già presente.")
        Rinomina(Ui(Function() My.Forms.Principale.TipoPagamentoToolStripMenuItem), Function() My.Forms.zGestPagamento, "Contanti", "Bonifico", "Il pagamento è già presente.")
        ' On an empty table Salva Nuovo waits for a code; a code cannot become one already present;
        ' an article deleted meanwhile is chosen with no text.
        Ui(Sub() My.Forms.Principale.ArtIvaToolStripMenuItem.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.zGestArtIva
               f.TextBox3.Text = "Esente"
               f.Button3.PerformClick()
           End Sub)
        ' Server runs the query on the server database, so its result is converted with CLng here
        ' rather than read through Conta, which reads the local one.
        Assert.Equal(0L, CLng(Server("SELECT count(*) FROM ARTIVA")))
        For Each a In {"Art.10", "Art.15"}
            Ui(Sub()
                   Dim f = My.Forms.zGestArtIva
                   f.TextBox2.Text = a
                   f.TextBox3.Text = "Esente"
                   f.Button3.PerformClick()
               End Sub)
        Next
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.zGestArtIva
               Clic(f, f.DataGridView1, 1)
               f.TextBox2.Text = "Art.10"
               f.Button2.PerformClick()
           End Sub)
        Assert.Equal({"L'Art. è già presente."}, Messaggi().ToArray())
        Assert.Equal({"Art.10", "Art.15"}, Ui(Function() Colonna(My.Forms.zGestArtIva.DataGridView1, 0)))
        Server("DELETE FROM ARTIVA")
        Ui(Sub()
               Dim f = My.Forms.zGestArtIva
               Clic(f, f.DataGridView1, 0)
           End Sub)
        Assert.Equal({"Art.10", ""}, Ui(Function() {My.Forms.zGestArtIva.TextBox1.Text, My.Forms.zGestArtIva.TextBox3.Text}))
    End Sub

    <Fact>
    Public Sub Protocollo_InserisciModificaRimuovi_LaNumerazioneResta()
        Fresco()
        ' Each entry gets the next protocol number, starting at 1000000000. TextBox2 shows the
        ' number the next entry would take.
        Ui(Sub() My.Forms.Principale.ProtocolloToolStripMenuItem.PerformClick())
        For Each d In {({"Fattura acquisto n. 5", "Fornitore Bianchi"}), ({"Contratto affitto", "Locale"}), ({"Lettera banca", ""})}
            Ui(Sub()
                   Dim f = My.Forms.Protocollo
                   f.TextBox1.Text = d(0)
                   f.TextBox3.Text = d(1)
                   f.Button1.PerformClick()
               End Sub)
        Next
        Assert.Equal({"1000000000", "1000000001", "1000000002"}, Ui(Function() Colonna(My.Forms.Protocollo.DataGridView5, 1)))
        Assert.Equal("1000000003", Ui(Function() My.Forms.Protocollo.TextBox2.Text))
        Ui(Sub()
               Dim f = My.Forms.Protocollo
               ' Row 1 is picked through column 1, the number column, and only its description
               ' changes.
               Clic(f, f.DataGridView5, 1, 1)
               f.TextBox1.Text = "Contratto affitto 2027"
               f.Button2.PerformClick()
           End Sub)
        ' Removing an entry in the middle keeps its number; removing the last frees it.
        For Each riga In {0, 2}
            ' Rows 0 and 2 are removed in that order. The first removal keeps its row as Documento
            ' Rimosso, so index 2 still points at the third entry when it is removed.
            Ui(Sub()
                   Dim f = My.Forms.Protocollo
                   Clic(f, f.DataGridView5, riga, 1)
                   f.Button3.PerformClick()
               End Sub)
        Next
        ' Row 0 keeps its number with the text Documento Rimosso, the third row is gone, and its
        ' number 1000000002 is offered again.
        Assert.Equal("1000000000|Documento Rimosso;1000000001|Contratto affitto 2027", Valore("SELECT group_concat(NumProtocollo||'|'||Descrizione,';') FROM (SELECT * FROM Protocollo ORDER BY ID)"))
        Assert.Equal("1000000002", Ui(Function() My.Forms.Protocollo.TextBox2.Text))
        ' An entry made by a received invoice cannot be changed here.
        Esegui("INSERT INTO Protocollo (NumProtocollo,Descrizione,Provenienza,IDProvenienza,Nota) VALUES (1000000002,'Fattura ricevuta 7','FattureRicevute',7,'')")
        ' Button4 is pressed before the pick so that the grid lists the row just inserted, which
        ' row 2 must reach. Editing that row raises the refusal naming its source and leaves its
        ' description as inserted.
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.Protocollo
               f.Button4.PerformClick()
               Clic(f, f.DataGridView5, 2, 1)
               f.TextBox1.Text = "altro"
               f.Button2.PerformClick()
           End Sub)
        Assert.Equal({"Impossibile modificare l'elemento inserito da 'FattureRicevute'"}, Messaggi().ToArray())
        Assert.Equal("Fattura ricevuta 7", Valore("SELECT Descrizione FROM Protocollo WHERE IDProvenienza=7"))
    End Sub

    ' ---------------------------------------------------------------- server mode (z forms)

    ' The password as the z forms store it: every character moved on by 4.
    Private Shared Function Codificata(p As String) As String
        ' Adds 4 to the UTF-16 code of each character: p (112) becomes t (116), and X (88) becomes
        ' a backslash (92).
        Return New String(p.Select(Function(c) ChrW(AscW(c) + 4)).ToArray())
    End Function

    ''' <summary>
    ''' A first start in server mode: Database.mdb pointing at the principale database, whose users,
    ''' log and tables of these jobs are emptied; the administrator "Anna" (zpass1) is saved through
    ''' zInsUtente, as the start asks. The local database is new, or (usatoInLocale) one used in local
    ''' mode before, as README.md switches it: the later starts need its local operation log.
    ''' </summary>
    Private Sub ModoServer(Optional usatoInLocale As Boolean = False)
        ' Set first, so Dispose rebuilds the databases even if a later step fails.
        serverUsato = True
        NuoviDatabase()
        ' With usatoInLocale, the local database also gets the local administrator and log before
        ' the switch to the server.
        If usatoInLocale Then Pronto()
        NuovoServer()
        ' The start must ask for the first administrator. Only the name and the two passwords are
        ' then set on zInsUtente.
        Avvia()
        Assert.Contains("Per prima cosa inserire i dati dell'Utente Amministratore", Messaggi())
        Ui(Sub()
               Dim f = My.Forms.zInsUtente
               f.TextBox1.Text = "Anna"
               f.TextBox3.Text = "zpass1"
               f.TextBox4.Text = "zpass1"
               f.Button1.PerformClick()
           End Sub)
    End Sub

    <Fact>
    Public Sub Server_PrimoAmministratore_NuovoAccount_AccessoDaZSelUtente()
        ModoServer()
        ' The server stores the password encoded, so the expected value is Codificata of the plain
        ' one.
        Assert.Equal(Codificata("zpass1"), Server("SELECT Password FROM Utente WHERE Nome='Anna' AND Ruolo='Amministratore' AND Attivo='SI'"))
        ' The menus open without asking for a second, local administrator.
        Assert.True(Ui(Function() My.Forms.Principale.ClientiToolStripMenuItem.Enabled))
        ' The local Utente table stays empty, while Utente2 holds the server administrator as the
        ' session user.
        Assert.False(Ui(Function() My.Forms.InsUtente.Visible))
        Assert.Equal(0L, Conta("SELECT count(*) FROM Utente"))
        Assert.Equal("Anna", Valore("SELECT NOME FROM Utente2 WHERE ID=1"))

        Ui(Sub() My.Forms.Principale.ToolStripMenuItem49.PerformClick())
        ' A new account with the existing administrator's password is refused with a request for
        ' another password. zpass2 is then accepted, stored encoded, and logged under the
        ' administrator.
        Ui(Sub()
               Dim f = My.Forms.zInsUtente
               f.TextBox1.Text = "Paolo"
               f.TextBox3.Text = "zpass1"
               f.TextBox4.Text = "zpass1"
               f.ComboBox1.Text = "Dipendente"
               f.Button1.PerformClick()
           End Sub)
        Assert.Equal({"La Password non è valida." & vbCr & "Cambiare Password."}, Messaggi().ToArray())
        Ui(Sub()
               Dim f = My.Forms.zInsUtente
               f.TextBox3.Text = "zpass2"
               f.TextBox4.Text = "zpass2"
               f.Button1.PerformClick()
           End Sub)
        Assert.Equal(Codificata("zpass2"), Server("SELECT Password FROM Utente WHERE Nome='Paolo' AND Ruolo='Dipendente'"))
        Assert.Equal(1L, CLng(Server("SELECT count(*) FROM Operazioni WHERE Testo='Aggiunto l''Utente: Paolo con il ruolo di Dipendente' AND Utente='Anna'")))

        ' Two users: the start asks who works, on the server's accounts.
        Avvia()
        Assert.True(Ui(Function() My.Forms.zSelUtente.Visible))
        Assert.False(Ui(Function() My.Forms.SelUtente.Visible))
        ' zpass2 belongs to the other account, so it is denied for the administrator. The right
        ' password greets the user and enables the menus.
        Ui(Sub()
               Dim f = My.Forms.zSelUtente
               f.UsernameTextBox.Text = "Anna"
               f.PasswordTextBox.Text = "zpass2"
               f.OK.PerformClick()
           End Sub)
        Assert.Equal({"Utente Disattivato o" & vbCr & "Dati Incorretti!" & vbCr & "Accesso Negato."}, Messaggi().ToArray())
        Ui(Sub()
               Dim f = My.Forms.zSelUtente
               f.UsernameTextBox.Text = "Anna"
               f.PasswordTextBox.Text = "zpass1"
               f.OK.PerformClick()
           End Sub)
        Assert.Equal("Benvenuto Anna", Messaggi().First())
        Assert.True(Ui(Function() My.Forms.Principale.ClientiToolStripMenuItem.Enabled))
        ' The administrator sees the account items.
        Assert.True(Ui(Function() My.Forms.Principale.ToolStripMenuItem50.Available))
        Assert.True(Ui(Function() My.Forms.Principale.ToolStripMenuItem51.Available))
    End Sub

    <Fact>
    Public Sub Server_ModificaDisattivaRiattiva_ArchivioOperazioni()
        ModoServer(True)
        ' The second user is inserted already encoded and inactive, so only one active account
        ' exists at the next start.
        Server("INSERT INTO Utente (Nome,Cognome,Password,Ruolo,Indirizzo,Telefono,Cellulare,Attivo) VALUES ('Paolo','-','" & Codificata("zpass2") & "','Dipendente','-','-','-','NO')")
        ' A later start with the one administrator logs in by itself and shows the account items.
        Avvia()
        Assert.True(Ui(Function() My.Forms.Principale.ToolStripMenuItem50.Available))
        ' The user is reactivated after the start so the edit, deactivate and reactivate forms can
        ' find it.
        Server("UPDATE Utente SET Attivo='SI'")
        Messaggi()

        Ui(Sub() My.Forms.Principale.ToolStripMenuItem50.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.zModificaUtente
               f.ComboBox2.Text = "Paolo"
               f.TextBox9.Text = "zpass2"
               f.Button2.PerformClick()
           End Sub)
        ' After the password check, the edit form shows the password decoded in TextBox3.
        Assert.Equal("zpass2", Ui(Function() My.Forms.zModificaUtente.TextBox3.Text))
        Ui(Sub()
               Dim f = My.Forms.zModificaUtente
               f.TextBox3.Text = "zpassword3"
               f.TextBox4.Text = "zpassword3"
               f.ComboBox1.Text = "Collaboratore"
               f.Button1.PerformClick()
           End Sub)
        ' The new password is stored encoded together with the new role; concat is the server's
        ' string join.
        Assert.Equal(Codificata("zpassword3") & "|Collaboratore", Server("SELECT concat(Password,'|',Ruolo) FROM Utente WHERE Nome='Paolo'"))

        Ui(Sub() My.Forms.Principale.ToolStripMenuItem51.PerformClick())
        ' ToolStripMenuItem51 deactivates and ToolStripMenuItem52 reactivates. Index 0 of each
        ' list is the second user, as the Attivo checks on the server show.
        Ui(Sub()
               Dim f = My.Forms.zDisattivaUtente
               f.ListBox1.SelectedIndex = 0
               f.Button1.PerformClick()
           End Sub)
        Assert.Equal("NO", Server("SELECT Attivo FROM Utente WHERE Nome='Paolo'"))
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem52.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.zRiattivaUtente
               f.ListBox1.SelectedIndex = 0
               f.Button1.PerformClick()
           End Sub)
        Assert.Equal("SI", Server("SELECT Attivo FROM Utente WHERE Nome='Paolo'"))

        ' The z archive lists the server log: both status changes appear, the grid has as many
        ' rows as the server's Operazioni table, and every time cell starts with today's date in
        ' dd/MM/yyyy followed by '  /  '.
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem53.PerformClick())
        Dim testi = Ui(Function() Colonna(My.Forms.zArchivioOperazioni.DataGridView1, 1))
        Assert.Contains("L'Utente con username: Paolo è stato disattivato", testi)
        Assert.Contains("L'Utente con username: Paolo è stato riattivato", testi)
        Assert.Equal(CLng(Server("SELECT count(*) FROM Operazioni")), testi.Length)
        Assert.All(Ui(Function() Colonna(My.Forms.zArchivioOperazioni.DataGridView1, 0)), Sub(c) Assert.StartsWith(Date.Today.ToString("dd/MM/yyyy") & "  /  ", c))
        Assert.Empty(Messaggi())
    End Sub

    <Fact>
    Public Sub Server_Misure_Pagamenti_ArticoliIva()
        ModoServer()
        ' The Tabella script runs unchanged on the z forms, with the results read from the server.
        Tabella(Ui(Function() My.Forms.Principale.MisureToolStripMenuItem1), Function() My.Forms.zGestMisura, {"PZ", "KG", "LT"},
                "Unità di misura salvata.", "L'unità di misura è già presente.")
        Assert.Equal("LT", Server("SELECT group_concat(Nome) FROM Misura"))
        Tabella(Ui(Function() My.Forms.Principale.TipoPagamentoToolStripMenuItem), Function() My.Forms.zGestPagamento, {"Contanti", "Bonifico 30 gg", "Bonifico 60 gg"},
                "Pagamento salvato.", "Il pagamento è già presente.")
        Assert.Equal("Bonifico 60 gg", Server("SELECT group_concat(Nome) FROM Pagamento"))

        Ui(Sub() My.Forms.Principale.ArtIvaToolStripMenuItem.PerformClick())
        For Each a In {({"Art.10", "Esente art. 10"}), ({"Art.15", "Escluso art. 15"})}
            Ui(Sub()
                   Dim f = My.Forms.zGestArtIva
                   f.TextBox2.Text = a(0)
                   f.TextBox3.Text = a(1)
                   f.Button3.PerformClick()
               End Sub)
        Next
        ' Only the description of row 1 changes. Row 0 is then deleted with a queued Yes, leaving
        ' one article, joined as code|description.
        Ui(Sub()
               Dim f = My.Forms.zGestArtIva
               Clic(f, f.DataGridView1, 1)
               f.TextBox3.Text = "Escluso art. 15 DPR 633/72"
               f.Button2.PerformClick()
           End Sub)
        Risposte(MsgBoxResult.Yes)
        Ui(Sub()
               Dim f = My.Forms.zGestArtIva
               Clic(f, f.DataGridView1, 0)
               f.Button1.PerformClick()
           End Sub)
        Assert.Equal("Art.15|Escluso art. 15 DPR 633/72", Server("SELECT group_concat(concat(ARTIVA,'|',CONTENUTO)) FROM ARTIVA"))
    End Sub

    <Fact>
    Public Sub Server_DatiSocietari_Protocollo()
        ModoServer()
        Ui(Sub() My.Forms.Principale.DatiFatturazioneToolStripMenuItem.PerformClick())
        ' Two saves with street number 10 and then 12. Each document table must end with a single
        ' row carrying 12, so the second save updated the row rather than adding one.
        For Each n In {"10", "12"}
            Ui(Sub()
                   Dim f = My.Forms.zDatiFatt
                   f.TextBox1.Text = "Bottega Neri"
                   f.TextBox2.Text = "Corso Como"
                   f.TextBox3.Text = n
                   f.TextBox4.Text = "20100"
                   f.TextBox5.Text = "Milano (MI)"
                   f.TextBox6.Text = "Italia"
                   f.TextBox7.Text = "09876543210"
                   f.TextBox9.Text = "NRANNA80A41F205X"
                   f.Button1.PerformClick()
               End Sub)
        Next
        Assert.Equal({"Dati salvati.", "Dati salvati."}, Messaggi().ToArray())
        For Each t In {"DatiFatture", "DatiPreventivi", "DatiOrdinazione", "DatiDDT"}
            Assert.Equal("Bottega Neri|12|09876543210", Server("SELECT group_concat(concat(Nome,'|',N,'|',Piva)) FROM " & t))
        Next

        Ui(Sub() My.Forms.Principale.ProtocolloToolStripMenuItem.PerformClick())
        For Each d In {"Fattura acquisto n. 9", "Contratto leasing", "Lettera banca"}
            Ui(Sub()
                   Dim f = My.Forms.zProtocollo
                   f.TextBox1.Text = d
                   f.TextBox3.Text = "nota"
                   f.Button1.PerformClick()
               End Sub)
        Next
        ' The protocol steps repeat the local test on zProtocollo. The final list, in ID order and
        ' joined with ;, must show the same numbering.
        Ui(Sub()
               Dim f = My.Forms.zProtocollo
               Clic(f, f.DataGridView5, 1, 1)
               f.TextBox1.Text = "Contratto leasing 2027"
               f.Button2.PerformClick()
           End Sub)
        For Each riga In {0, 2}
            Ui(Sub()
                   Dim f = My.Forms.zProtocollo
                   Clic(f, f.DataGridView5, riga, 1)
                   f.Button3.PerformClick()
               End Sub)
        Next
        Assert.Equal("1000000000|Documento Rimosso;1000000001|Contratto leasing 2027", Server("SELECT group_concat(concat(NumProtocollo,'|',Descrizione) ORDER BY ID SEPARATOR ';') FROM Protocollo"))
    End Sub

    ' After a server mode test the next test starts on fresh databases.
    Public Sub Dispose() Implements IDisposable.Dispose
        If serverUsato Then
            NuoviDatabase()
        End If
    End Sub

    <Fact>
    Public Sub Avvio_AllarmeScadutoIeri_NessunAvvisoCompleanniSenzaNomi()
        Fresco()
        ' No customer, the demo one included, was born on this day of the year.
        Esegui("UPDATE Anagrafica SET DataNascita='1980-" & Date.Today.AddMonths(6).ToString("MM") & "-28 00:00:00'")
        ' A reminder for yesterday at 23:59, still active: it fell due while the program was closed.
        Esegui("UPDATE Allarme SET OK=1,Ora1=23,Min1=59,Data1='" & Date.Today.AddDays(-1).ToString("yyyy-MM-dd") & " 00:00:00' WHERE ID=0")
        ' The start must raise the notice about reminders that expired while the program was
        ' closed, and no birthday list.
        Avvia()
        Dim m = Messaggi()
        Assert.Contains("ATTENZIONE!!!" & vbCr & "Ci sono degli allarmi che sono scaduti mentre il software non era attivo!", m)
        Assert.DoesNotContain(m, Function(t) t.StartsWith("Compleanni di oggi"))
    End Sub

    <Fact>
    Public Sub SchedaCliente_RicercaSenzaVendite_TotaliAZero()
        ' Only Pronto runs here. The customer is added to whatever Anagrafica holds and found
        ' again by MAX(ID).
        Pronto()
        Esegui("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,CodiceFiscale,DataNascita,Sesso,ResCitta,ResVia,ResN,ResCap,ResStato,DomCitta,DomVia,DomN,DomCap,DomStato,Piva,Mail1,Mail2,Tel1,Tel2,Fax1,Fax2,Cell1,Cell2,Nota1,Nota2,Nota3,Nota4,Data,ResProvincia,DomProvincia) " &
               "VALUES ('','Viola','Rita','','1980-05-24 00:00:00','','','','','','','','','','','','','','','','','','','','','','','','','2026-01-10 00:00:00','','')")
        Dim idc = Conta("SELECT MAX(ID) FROM Anagrafica")
        ' One sale dated today: quantity 2 at price 8 for that customer.
        Esegui("INSERT INTO StatCli (IDCliente,CodBar,Descrizione,Prezzo,Data,Ora,Qta,CH,PAG,IDMerce,NomeCli,IDDipendente,NomeDip,PrezzoListino,MultiBC) VALUES " &
               "(" & idc & ",'800','Shampoo',8,'" & Date.Today.ToString("yyyy-MM-dd") & " 00:00:00','1899-12-30 10:00:00',2,'S','Contanti',1,'Viola Rita',1,'OP',8,'')")
        Ui(Sub() My.Forms.Principale.ClientiToolStripMenuItem1.PerformClick())
        Ui(Sub()
               Dim a = My.Forms.AnagraficaClienti
               ' The customer row is found by column 2, the surname, and made current before
               ' Button5 opens the card.
               a.DataGridView1.CurrentCell = a.DataGridView1.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(2).Value) = "Viola").Cells(2)
               a.Button5.PerformClick()
           End Sub)
        Ui(Sub()
               Dim f = My.Forms.SchedaCliente
               ' Button13 searches the card's period, and TextBox17 shows 2 × 8 = 16,00.
               f.Button13.PerformClick()
               Assert.Equal("16,00", f.TextBox17.Text)
               ' A period without sales: no rows and no amounts of the search before.
               f.DateTimePicker8.Value = New Date(2000, 1, 1)
               f.DateTimePicker7.Value = New Date(2000, 1, 31)
               f.Button13.PerformClick()
               ' Both totals return to 0,00 rather than keeping the previous result.
               Assert.Equal({"0,00", "0,00"}, {f.TextBox13.Text, f.TextBox17.Text})
               f.Close()
           End Sub)
        Ui(Sub() My.Forms.AnagraficaClienti.Close())
    End Sub

    <Fact>
    Public Sub Server_PasswordConX_AccessoEModificaRegistrataAChiLaFa()
        ModoServer(True)
        ' A second administrator whose password has an X, a backslash once encoded.
        Server("INSERT INTO Utente (Nome,Cognome,Password,Ruolo,Indirizzo,Telefono,Cellulare,Attivo) VALUES ('Paolo','-','" & Codificata("Xpass2").Replace("\", "\\") & "','Amministratore','-','-','-','SI')")
        Avvia()
        Messaggi()
        ' With two active administrators, the start asks who is working. The login with the X
        ' password must succeed.
        Ui(Sub()
               Dim f = My.Forms.zSelUtente
               f.UsernameTextBox.Text = "Paolo"
               f.PasswordTextBox.Text = "Xpass2"
               f.OK.PerformClick()
           End Sub)
        Assert.Equal("Benvenuto Paolo", Messaggi().First())
        ' The edit unlocks with the same password and saves only a new phone number.
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem50.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.zModificaUtente
               f.ComboBox2.Text = "Paolo"
               f.TextBox9.Text = "Xpass2"
               f.Button2.PerformClick()
               f.TextBox6.Text = "0612345"
               f.Button1.PerformClick()
           End Sub)
        Assert.Equal("Dati Modificati", Ui(Function() My.Forms.zModificaUtente.TextBox8.Text))
        ' The log names the user at work, not the first administrator.
        Assert.Equal("Paolo", Server("SELECT Utente FROM Operazioni WHERE Testo LIKE 'Modificato l''Utente: Paolo%'"))
    End Sub

    <Fact>
    Public Sub Server_NumerazioniDate_CambioDaFattureADDT_NessunElementoSelezionato()
        ModoServer()
        ' One invoice and one delivery note are inserted on the server, both for the same year.
        Server("INSERT INTO Fatture (ID,Numero,Giorno,Mese,Anno) VALUES (1,1,5,3,2001)")
        Server("INSERT INTO DDT (ID,Numero,Giorno,Mese,Anno) VALUES (1,7,20,4,2001)")
        Ui(Sub() My.Forms.Principale.NumerazioniDateToolStripMenuItem.PerformClick())
        Messaggi()
        ' The invoice picked, then the delivery notes listed: no row of them is picked, so none is saved.
        Ui(Sub()
               Dim f = My.Forms.zNumerazioniDateContabilità
               ' The year is picked and loaded with Button2, then the invoice in row 0 of
               ' DataGridView4. Switching RadioButton2 lists the notes with none picked, so
               ' Button1 refuses with a single message.
               f.NumericUpDown1.Value = 2001
               f.Button2.PerformClick()
               Clic(f, f.DataGridView4, 0)
               f.RadioButton2.Checked = True
               f.Button1.PerformClick()
           End Sub)
        Assert.Equal({"Nessun elemento selezionato!"}, Messaggi().ToArray())
    End Sub

End Class
