Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Reflection

''' <summary>
''' Under Mono: pictures loaded and saved by path, attachments copied by name, the restart after
''' Server / Client, the towns' cadastral codes.
''' </summary>
Public Class MonoPercorsiTest

    <Fact>
    Public Sub Immagini_SfondoLogoEFotoDelNoleggio()
        ' New databases: the company data that other tests write by hand (Logo Null) is not the program's.
        NuoviDatabase()
        Pronto()
        Dim sfondo = Immagine("sfondo.png", 64, 48, ImageFormat.Png)
        Scegli(sfondo)
        Ui(Sub() My.Forms.Principale.PersonalizzaToolStripMenuItem.PerformClick())
        Assert.Equal("SfondoPersonalizzato png", Valore("SELECT CampoA1 || ' ' || CampoA2 FROM Table19 WHERE CODICE='Sfondo'"))
        Assert.Equal(New Size(64, 48), Ui(Function() My.Forms.Principale.BackgroundImage.Size))

        ' Dati Societari: the logo is copied into the LOGO folder, shown, and saved for the documents.
        Dim logo = Immagine("logo.bmp", 40, 20, ImageFormat.Bmp)
        Ui(Sub() My.Forms.Principale.DatiFatturazioneToolStripMenuItem.PerformClick())
        Scegli(logo)
        Ui(Sub()
               Dim f = My.Forms.DatiFatt
               For Each t In {f.TextBox1, f.TextBox2, f.TextBox3, f.TextBox4, f.TextBox5, f.TextBox6, f.TextBox7, f.TextBox9}
                   t.Text = "Negozio Prova"
               Next
               f.Button2.PerformClick()
               f.Button1.PerformClick()
           End Sub)
        Dim copia = CStr(Valore("SELECT Logo FROM DatiDDT WHERE ID=0"))
        Assert.Equal(Path.Combine(Cartella, "LOGO"), Path.GetDirectoryName(copia))
        Assert.Equal("logo.bmp", Ui(Function() My.Forms.DatiFatt.TextBox10.Text))
        Assert.Equal(New Size(40, 20), Ui(Function() My.Forms.DatiFatt.PictureBox1.Image.Size))
        ' The print routines draw Image.FromFile of the stored Logo.
        Using l = Image.FromFile(copia)
            Assert.Equal(New Size(40, 20), l.Size)
        End Using

        ' Prodotti per Noleggio: the picture goes into Noleggio\<ID><Identificativo>.
        Esegui("INSERT INTO NoleggioPunti (Denominazione,Telefono,Indirizzo) VALUES ('Punto Foto','051111','Via Roma 1')")
        Ui(Sub() My.Forms.Principale.ProdottiPerNoleggioToolStripMenuItem.PerformClick())
        Scegli(sfondo)
        Ui(Sub()
               Dim f = My.Forms.NoleggioProdotti
               f.ButtonImg.PerformClick()
               f.TextBox2.Text = "FOTO01"
               f.TextBox3.Text = "Bicicletta"
               f.Button1.PerformClick()
           End Sub)
        Dim nome = Valore("SELECT ID FROM NoleggioProdotti WHERE Identificativo='FOTO01'") & "FOTO01"
        Dim foto = Path.Combine(Cartella, "Noleggio", nome, nome & ".bmp")
        Assert.Equal(foto, Valore("SELECT Immagine FROM NoleggioProdotti WHERE Identificativo='FOTO01'"))
        Using f = Image.FromFile(foto)
            Assert.Equal(New Size(64, 48), f.Size)
        End Using

        ' The next start shows the chosen background again, and nothing fails on the way.
        Messaggi()
        Avvia()
        Assert.Equal(New Size(64, 48), Ui(Function() My.Forms.Principale.BackgroundImage.Size))
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
    End Sub

    <Fact>
    Public Sub Contratti_TipologiaConAllegati_CopiatiNellaCartellaDellaTipologia()
        NuoviDatabase()
        Pronto()
        Dim allegato = Path.Combine(Cartella, "patto.txt")
        File.WriteAllText(allegato, "patto")
        Ui(Sub() My.Forms.Principale.ContrattiToolStripMenuItem.PerformClick())
        Scegli(allegato)
        Ui(Sub()
               Dim f = My.Forms.Contratti
               f.Button4.PerformClick()
               f.TextBox2.Text = "Noleggio con patto"
               f.TextBox3.Text = "Con allegato"
               f.Button1.PerformClick()
           End Sub)
        Assert.Contains("Tipologia di Contratto Inserita!", Messaggi())
        Dim sql = "SELECT group_concat(a.percorso, '|') FROM ContrattiTipologiaAllegati a JOIN ContrattiTipologia t ON t.ID=a.IDTipologia WHERE t.Nome='Noleggio con patto'"
        Dim copia = CStr(Valore(sql))
        Assert.Equal("patto.txt", Path.GetFileName(copia))
        Assert.Equal("patto", File.ReadAllText(copia))

        ' An attachment added when the type is changed is copied beside the first one.
        Dim secondo = Path.Combine(Cartella, "listino.txt")
        File.WriteAllText(secondo, "listino")
        Scegli(secondo)
        ' Change it? Yes; the name exists already (its own), go on? Yes; rename it? No.
        Risposte(MsgBoxResult.Yes, MsgBoxResult.Yes, MsgBoxResult.No)
        Ui(Sub()
               Dim f = My.Forms.Contratti
               Dim riga = f.DataGridView2.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(1).Value) = "Noleggio con patto").Index
               f.DataGridView2.CurrentCell = f.DataGridView2.Rows(riga).Cells(1)
               f.GetType().GetMethod("DataGridView2_CellClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, {f.DataGridView2, New DataGridViewCellEventArgs(1, riga)})
               f.Button4.PerformClick()
               f.Button2.PerformClick()
           End Sub)
        Dim copie = CStr(Valore(sql)).Split("|"c)
        Assert.Equal({"patto.txt", "listino.txt"}, copie.Select(Function(c) Path.GetFileName(c)).ToArray())
        Assert.Equal("listino", File.ReadAllText(copie(1)))
    End Sub

    <Fact>
    Public Sub zContratti_TipologiaConAllegato_CopiatoNellaCartellaDellaTipologia()
        Pronto()
        AvviaServer()
        Dim allegato = Path.Combine(Cartella, "zpatto.txt")
        File.WriteAllText(allegato, "patto")
        Ui(Sub() My.Forms.Principale.ContrattiToolStripMenuItem.PerformClick())
        Scegli(allegato)
        Ui(Sub()
               Dim f = My.Forms.zContratti
               f.Button4.PerformClick()
               f.TextBox2.Text = "Noleggio con patto"
               f.TextBox3.Text = "Con allegato"
               f.Button1.PerformClick()
           End Sub)
        Dim copia = CStr(Server("SELECT a.percorso FROM ContrattiTipologiaAllegati a JOIN ContrattiTipologia t ON t.ID=a.IDTipologia WHERE t.Nome='Noleggio con patto'"))
        Assert.Equal("zpatto.txt", Path.GetFileName(copia))
        Assert.Equal("patto", File.ReadAllText(copia))
    End Sub

    <Fact>
    Public Sub ServerClient_RiavviaIlProgramma_ComeServerEComeClient()
        Pronto()
        Esegui("INSERT INTO Table19 (CODICE,note1) VALUES ('NET','')")
        Risposte(MsgBoxResult.Yes)
        ' The item is enabled only past the demo (the licence check stays in force): forced on here.
        Ui(Sub()
               My.Forms.Principale.ServerClientToolStripMenuItem.Enabled = True
               My.Forms.Principale.ServerClientToolStripMenuItem.PerformClick()
           End Sub)
        Assert.Contains("Postazione impostata come SERVER." & vbCr & "Il software sarà riavviato per rendere effettive le modifiche.", Messaggi())
        Assert.Equal(0L, Valore("SELECT count(*) FROM Table19 WHERE CODICE='NET'"))
        ' This instance closed itself after starting the program again.
        Assert.False(Ui(Function() Application.OpenForms.Cast(Of Form)().Any(Function(x) x.Name = "Principale")))
        Avvia()
        Assert.True(Ui(Function() My.Forms.Principale.ClientiToolStripMenuItem.Enabled))

        ' Started again as a client: the server's database is the path the file dialog gave, and
        ' its folder holds the data.
        Dim server = Path.Combine(Cartella, "server")
        Directory.CreateDirectory(server)
        Dim db = Path.Combine(server, "Database.mdb")
        File.Copy(Path.Combine(Cartella, "Database.mdb"), db, True)
        Esegui("INSERT INTO Table19 (CODICE,note1) VALUES ('NET','" & String.Concat(db.Select(Function(c) ChrW(AscW(c) + 3))).Replace("'", "''") & "')")
        Avvia()
        Dim mostrati = Messaggi()
        Assert.Contains("Client Collegato.", mostrati)
        Assert.DoesNotContain(mostrati, Function(m) m.StartsWith("Unexpected error"))
        Assert.Equal(server, Ui(Function() My.Forms.Principale.PercorsoDati))
    End Sub

    <Fact>
    Public Sub CaclocaCodFisc_UnComunePerNome_QuelloAttuale()
        Pronto()
        Ui(Sub()
               Dim f = My.Forms.CaclocaCodFisc
               f.MdiParent = My.Forms.Principale
               f.Show()
               f.TextBox1.Text = "TORIN"
               f.ComboBox4.SelectedItem = "TORINO"
               f.ComboBox1.SelectedItem = "01"
               f.ComboBox2.SelectedItem = "01"
               f.ComboBox3.SelectedItem = "80"
               f.opzM.Checked = True
               f.txtCognome.Text = "Rossi"
               f.txtNome.Text = "Mario"
               f.cmdCalcolaCF.PerformClick()
           End Sub)
        Assert.Equal("RSSMRA80A01L219", Ui(Function() My.Forms.CaclocaCodFisc.txtCF.Text).Substring(0, 15))
        Ui(Sub() My.Forms.CaclocaCodFisc.Dispose())
        ' One row a name: the current town's code where there is one (BARI, not the former one
        ' in Sardinia), a former town's where no current town has the name.
        Assert.Equal(0L, Valore("SELECT count(*) FROM (SELECT Descrizione FROM Comuni GROUP BY Descrizione HAVING count(*) > 1)"))
        Assert.Equal("A662 A001", Valore("SELECT (SELECT Codice FROM Comuni WHERE Descrizione='BARI') || ' ' || (SELECT Codice FROM Comuni WHERE Descrizione='ABANO BAGNI')"))
    End Sub

    ' A picture of the given size written in Cartella.
    Private Shared Function Immagine(nome As String, larghezza As Integer, altezza As Integer, formato As ImageFormat) As String
        Dim p = Path.Combine(Cartella, nome)
        Using b As New Bitmap(larghezza, altezza)
            b.Save(p, formato)
        End Using
        Return p
    End Function

    ' Answers the next file dialog the program shows with percorso, as a user types the folder and
    ' then the name, pressing Open each time (the harness answers message boxes only).
    Private Shared Sub Scegli(percorso As String)
        Ui(Sub()
               Dim passi As New Queue(Of String)({Path.GetDirectoryName(percorso), percorso})
               Dim t As New System.Windows.Forms.Timer With {.Interval = 100}
               AddHandler t.Tick,
                   Sub()
                       Dim aperte = Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible).ToList()
                       Dim f = aperte.FirstOrDefault(Function(x) x.GetType().Name = "DialogForm")
                       If f Is Nothing OrElse aperte.Any(Function(x) x.GetType().Name = "MessageBoxForm") Then Return
                       Dim d = f.GetType().GetField("owner", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)
                       Dim campo = Function(n As String) GetType(FileDialog).GetField(n, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(d)
                       SenzaMiniature(f,
                           Sub()
                               DirectCast(campo("fileNameComboBox"), ComboBox).Text = passi.Dequeue()
                               If passi.Count = 0 Then t.Dispose()
                               DirectCast(campo("openSaveButton"), Button).PerformClick()
                           End Sub)
                   End Sub
               t.Start()
           End Sub)
    End Sub

End Class
