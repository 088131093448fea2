''' <summary>The start of the program: first start, later starts, login.</summary>
Public Class AvvioTest

    <Fact>
    Public Sub PrimoAvvio_IniziaLaDemo_ChiedeLAmministratore_PoiApreIMenu()
        ' Bianchi Anna is stored before the first start so that the later check on Anagrafica
        ' shows the start replacing the registry's rows with the demo customer alone.
        NuoviDatabase()
        Esegui("INSERT INTO Anagrafica (Cognome,Nome) VALUES ('Bianchi','Anna')")
        ' On a first start the program asks for the administrator, shows InsUtente and keeps the
        ' customers menu disabled until one exists.
        Avvia()
        Assert.Contains("Per prima cosa inserire i dati dell'Utente Amministratore", Messaggi().ToArray())
        Assert.True(Ui(Function() My.Forms.InsUtente.Visible))
        Assert.False(Ui(Function() My.Forms.Principale.ClientiToolStripMenuItem.Enabled))
        ' The demo period starts today on this machine's volume serial.
        Assert.Equal(Date.Today.ToString("yyyy-MM-dd"), Valore("SELECT substr(DataInstall,1,10) FROM DatiSoftware"))
        ' The unlock field starts as ten zeros, and the disk code stored with the software must
        ' equal the one in DatiHardware.
        Assert.Equal("0000000000", Valore("SELECT Sblocco FROM DatiSoftware"))
        Assert.Equal(Valore("SELECT CodiceHD FROM DatiHardware"), Valore("SELECT CodiceHD FROM DatiSoftware"))
        ' DELETE * FROM Anagrafica leaves the demo customer alone.
        Assert.Equal("CLIENTE DEMO", Valore("SELECT group_concat(Cognome || ' ' || Nome) FROM Anagrafica"))

        ' Once the administrator is entered (Mario, pass1, active), InsUtente closes, the menus
        ' are enabled, the role shows in TextBox1 and no message box is raised.
        Amministratore()
        Assert.Equal("Amministratore", Valore("SELECT Ruolo FROM Utente WHERE Nome='Mario' AND [Password]='pass1' AND Attivo='SI'"))
        Assert.Equal("Mario", Valore("SELECT NOME FROM Utente2 WHERE ID=1"))
        Assert.False(Ui(Function() My.Forms.InsUtente.Visible))
        Assert.True(Ui(Function() My.Forms.Principale.ClientiToolStripMenuItem.Enabled))
        Assert.Equal("Amministratore", Ui(Function() My.Forms.Principale.TextBox1.Text))
        Assert.Empty(Messaggi())
    End Sub

    <Fact>
    Public Sub AvvioSuccessivo_ConUnUtente_EntraDaSolo()
        Pronto()
        ' A user turned off, stored before the administrator, is not the one who enters.
        Esegui("UPDATE Utente SET ID=ID+100")
        Esegui("INSERT INTO Utente (ID,Nome,Cognome,[Password],Ruolo,Indirizzo,Telefono,Cellulare,Attivo) VALUES (1,'Paolo','Neri','pass3','Dipendente','-','-','-','NO')")
        ' With a single active user, SelUtente stays hidden: that user enters directly, with the
        ' role in TextBox1 and the name in TextBox6.
        Avvia()
        Assert.DoesNotContain("Per prima cosa inserire i dati dell'Utente Amministratore", Messaggi())
        Assert.False(Ui(Function() My.Forms.SelUtente.Visible))
        Assert.True(Ui(Function() My.Forms.Principale.ClientiToolStripMenuItem.Enabled))
        Assert.Equal("Amministratore", Ui(Function() My.Forms.Principale.TextBox1.Text))
        Assert.Equal("Mario", Ui(Function() My.Forms.Principale.TextBox6.Text))
        ' Still inside the demo period.
        Assert.Equal("1", Ui(Function() My.Forms.Principale.TextDEMO.Text))
        ' The start is logged exactly once; the doubled quote escapes the apostrophe in the SQL
        ' literal.
        Assert.Equal(1L, Valore("SELECT count(*) FROM Operazioni WHERE Testo='L''Utente Amministratore ha avviato il Software' AND Utente='Mario'"))
    End Sub

    <Fact>
    Public Sub AvvioConPiuUtenti_AccedeSoloConLaPassword()
        Pronto()
        ' A second active user makes the start stop at SelUtente, with the menus disabled until
        ' someone logs in.
        Esegui("INSERT INTO Utente (Nome,Cognome,[Password],Ruolo,Indirizzo,Telefono,Cellulare,Attivo) VALUES ('Luca','Verdi','pass2','Dipendente','-','-','-','SI')")
        Avvia()
        Assert.True(Ui(Function() My.Forms.SelUtente.Visible))
        Assert.False(Ui(Function() My.Forms.Principale.ClientiToolStripMenuItem.Enabled))

        ' The right name with the wrong password is refused with one message, leaves the menus
        ' disabled and is written to Negozio.log in the test folder.
        Accedi("Luca", "pass1")
        Assert.Equal({"Utente Disattivato o" & vbCr & "Dati Incorretti!" & vbCr & "Accesso Negato."}, Messaggi().ToArray())
        Assert.False(Ui(Function() My.Forms.Principale.ClientiToolStripMenuItem.Enabled))
        Assert.Contains("Utente inserito : Luca", IO.File.ReadAllText(IO.Path.Combine(Cartella, "Negozio.log")))

        ' The right password greets the user, enables the menus with the user's role and logs the
        ' access once.
        Accedi("Luca", "pass2")
        Assert.Equal({"Benvenuto Luca"}, Messaggi().ToArray())
        Assert.True(Ui(Function() My.Forms.Principale.ClientiToolStripMenuItem.Enabled))
        Assert.Equal("Dipendente", Ui(Function() My.Forms.Principale.TextBox1.Text))
        ' A role other than Amministratore does not see the orders menu.
        Assert.False(Ui(Function() My.Forms.Principale.OrdinazioniToolStripMenuItem.Visible))
        Assert.Equal(1L, Valore("SELECT count(*) FROM Operazioni WHERE Testo='L''Utente con username: Luca ha effettuato l''accesso'"))
    End Sub

    ''' <summary>
    ''' Fills SelUtente's fields and clicks OK inside Ui, the same way a user would enter them.
    ''' </summary>
    Private Sub Accedi(nome As String, password As String)
        Ui(Sub()
               Dim f = My.Forms.SelUtente
               f.UsernameTextBox.Text = nome
               f.PasswordTextBox.Text = password
               f.OK.PerformClick()
           End Sub)
    End Sub

    <Fact>
    Public Sub Avvio_StatCliConDataVuota_FinisceLAggiornamento()
        Pronto()
        ' A database from before the one-time StatCli date fix, with a sale that has no date.
        Esegui("DROP TABLE FixStatCli08102020")
        Esegui("INSERT INTO StatCli (IDCliente,Descrizione) VALUES (1,'senza data')")
        Avvia()
        ' The marker table exists again after the start, and the program reaches its menus.
        Assert.Equal(1L, Valore("SELECT count(*) FROM sqlite_master WHERE name='FixStatCli08102020'"))
        Assert.True(Ui(Function() My.Forms.Principale.ClientiToolStripMenuItem.Enabled))
    End Sub

    <Fact>
    Public Sub AvvioServer_MostraLIconaINet()
        Pronto()
        ' In server mode the INet item is available, and the server holds the VolantiniTot table
        ' in the principale schema.
        AvviaServer()
        Assert.True(Ui(Function() My.Forms.Principale.INetToolStripMenuItem.Available))
        Assert.Equal(1L, Server("SELECT count(*) FROM information_schema.tables WHERE table_schema='principale' AND table_name='VolantiniTot'"))
    End Sub

End Class
