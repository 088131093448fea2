Partial Class Principale
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Principale))
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.ClientiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.ClientiToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnagraficaDipendentiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnagraficaFornitoriToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnagraficaRappresentatiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.SMSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator25 = New System.Windows.Forms.ToolStripSeparator()
        Me.RubricaTelefonicaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ScadenzarioToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InviaEmailToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CalendarioToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaloneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SchedaAttivitàToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ArchivioSituazioniToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator37 = New System.Windows.Forms.ToolStripSeparator()
        Me.TipoContattoToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MaterialiToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MerceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProdottiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem21 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem27 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem29 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem30 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem31 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem32 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem33 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.StoricoVenditeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator21 = New System.Windows.Forms.ToolStripSeparator()
        Me.CarrelloToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListaCarrelliToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator32 = New System.Windows.Forms.ToolStripSeparator()
        Me.NoleggioToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GestionePuntiDiNoleggioToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProdottiPerNoleggioToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GestioneNoleggioToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator34 = New System.Windows.Forms.ToolStripSeparator()
        Me.StampaBarCodeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StoricoMerceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator27 = New System.Windows.Forms.ToolStripSeparator()
        Me.StatisticheMerceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatisticheVenditeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.GestioneOfferteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NuovoVolantinoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator23 = New System.Windows.Forms.ToolStripSeparator()
        Me.RiceraOnLineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelReteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CercaNellaReteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SincronizzaReteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
        Me.ProdottiToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnagraficaTessereToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GestioneCardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImpostazioniToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator35 = New System.Windows.Forms.ToolStripSeparator()
        Me.TessereMasterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MagazzinoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InserisciMagazzinoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ModificaMagazzinoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CancellaMagazzinoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.InventarioMagazzinoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OrdinazioniToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NuovaOrdinazioneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ModificaOrdinazioneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CancellaOrdinazioneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListaOrdinazioniToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator26 = New System.Windows.Forms.ToolStripSeparator()
        Me.MerceOrdinataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator47 = New System.Windows.Forms.ToolStripSeparator()
        Me.EcommerceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FatturazioneToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.DatiFatturazioneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.FatturaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EmesseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripMenuItem()
        Me.RicevuteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem16 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem17 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem18 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem19 = New System.Windows.Forms.ToolStripMenuItem()
        Me.FatturazioneElettronicaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.FatturazioneElettRapidaV12ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator40 = New System.Windows.Forms.ToolStripSeparator()
        Me.FattureElettronichePAToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FattureElettronichePRToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator39 = New System.Windows.Forms.ToolStripSeparator()
        Me.VecchieFtPAV11ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.DDTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EmettiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ModificaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CancellaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator24 = New System.Windows.Forms.ToolStripSeparator()
        Me.NumerazioniDateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.PrimaNotaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem20 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator30 = New System.Windows.Forms.ToolStripSeparator()
        Me.ProtocolloToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator33 = New System.Windows.Forms.ToolStripSeparator()
        Me.ContrattiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PreventiviToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem22 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem23 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem25 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem26 = New System.Windows.Forms.ToolStripMenuItem()
        Me.DatiInterniToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpsioniDiStampaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator19 = New System.Windows.Forms.ToolStripSeparator()
        Me.DatiInterniToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpzioniTipologieToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.DatiEmailToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.DatiFatttureDDTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MisureToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TipoPagamentoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ArtIvaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AliquoteIvaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator36 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem24 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator38 = New System.Windows.Forms.ToolStripSeparator()
        Me.StrumentiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator28 = New System.Windows.Forms.ToolStripSeparator()
        Me.DatabaseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EsportaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.ServerClientToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ServerRemotoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.AssistenzaRemotaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator20 = New System.Windows.Forms.ToolStripSeparator()
        Me.SfondoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PredefinitoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PersonalizzaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator22 = New System.Windows.Forms.ToolStripSeparator()
        Me.AggiornamentoSoftwareToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem46 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem47 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem48 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem49 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem50 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElencoUtentiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem51 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem52 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem53 = New System.Windows.Forms.ToolStripMenuItem()
        Me.VisualOperazioniToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem54 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem55 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem56 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem57 = New System.Windows.Forms.ToolStripMenuItem()
        Me.InserisciCodiceValiditàToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AttivazioneModuliToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator29 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem28 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClockToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AllarmToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.INetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RegaliToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Offerta03ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Offerta01ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Offerta02ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OrdinaUnPremioToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator31 = New System.Windows.Forms.ToolStripSeparator()
        Me.PromozioneBonusToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TrovaNuoviClientiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBox8 = New System.Windows.Forms.TextBox()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.FattureINS = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TextBoxPassMySql = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.TextBoxUserMySql = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TextBoxDataBaseMySql = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TextBoxDominioMySql = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TextBoxLocal = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TextBoxROL = New System.Windows.Forms.TextBox()
        Me.TextModuliN = New System.Windows.Forms.TextBox()
        Me.TextModuli = New System.Windows.Forms.TextBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.BackgroundWorker2 = New System.ComponentModel.BackgroundWorker()
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Label20 = New System.Windows.Forms.Label()
        Me.IVA2021 = New System.Windows.Forms.TextBox()
        Me.VARIVA2 = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.VARIVA1 = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.IVA2123 = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.TextBoxNMaxFatture = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.TextBoxNegozioFatture = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.TextBoxCircuitoFatture = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.TextBoxPassFatture = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.TextBoxUserFatture = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.TextBoxDataBaseFatture = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.TextBoxDominioFatture = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.TextBoxFOL = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.OrdinazioneINS = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.SERIALC = New System.Windows.Forms.TextBox()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.IVA4 = New System.Windows.Forms.TextBox()
        Me.IVA3 = New System.Windows.Forms.TextBox()
        Me.IVA2 = New System.Windows.Forms.TextBox()
        Me.IVA1 = New System.Windows.Forms.TextBox()
        Me.Label79 = New System.Windows.Forms.Label()
        Me.Label81 = New System.Windows.Forms.Label()
        Me.TextSchedaCli = New System.Windows.Forms.TextBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.TextBoxSMS = New System.Windows.Forms.TextBox()
        Me.BackgroundWorker4 = New System.ComponentModel.BackgroundWorker()
        Me.BackgroundWorker5 = New System.ComponentModel.BackgroundWorker()
        Me.BackgroundWorker6 = New System.ComponentModel.BackgroundWorker()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.BoxTessereFidelity = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextDEMO = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TextBoxGOLD = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TextBoxIVORY = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TextBoxSILVER = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.TextBoxSTAR = New System.Windows.Forms.TextBox()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.TextBoxiAccount = New System.Windows.Forms.TextBox()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.TextBoxiPreventivi = New System.Windows.Forms.TextBox()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.TextBoxiScadenzario = New System.Windows.Forms.TextBox()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.TextBoxiContabilità = New System.Windows.Forms.TextBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.TextBoxiMerce = New System.Windows.Forms.TextBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.TextBoxiAnagrafica = New System.Windows.Forms.TextBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.TextBoxiSystem = New System.Windows.Forms.TextBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.TextBoxiPassword = New System.Windows.Forms.TextBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.TextBoxiUser = New System.Windows.Forms.TextBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.TextBoxiDatabase = New System.Windows.Forms.TextBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.TextBoxiIndirizzo = New System.Windows.Forms.TextBox()
        Me.BackgroundWorker7 = New System.ComponentModel.BackgroundWorker()
        Me.OpenFileDialog2 = New System.Windows.Forms.OpenFileDialog()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.PrefBoll = New System.Windows.Forms.TextBox()
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.BackgroundWorker9 = New System.ComponentModel.BackgroundWorker()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.TextBoxInternetCheck = New System.Windows.Forms.TextBox()
        Me.BackgroundWorker10 = New System.ComponentModel.BackgroundWorker()
        Me.BackgroundWorker8 = New System.ComponentModel.BackgroundWorker()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.TextBoxAudio = New System.Windows.Forms.TextBox()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.TextBoxMarchioCE = New System.Windows.Forms.TextBox()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.TextBoxAutoCodEstInt = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.TextAutoSaveDB = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.TextOpzioneCompleanni = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.TextCompleanni = New System.Windows.Forms.TextBox()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.TextBoxPListini = New System.Windows.Forms.TextBox()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.TextBoxModAggMerceOrdinata = New System.Windows.Forms.TextBox()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.TextBoxPresentazione = New System.Windows.Forms.TextBox()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.TextBoxStep23 = New System.Windows.Forms.TextBox()
        Me.TextBoxStep22 = New System.Windows.Forms.TextBox()
        Me.TextBoxStep21 = New System.Windows.Forms.TextBox()
        Me.TextBoxStep20 = New System.Windows.Forms.TextBox()
        Me.TextBoxStep19 = New System.Windows.Forms.TextBox()
        Me.TextBoxStep18 = New System.Windows.Forms.TextBox()
        Me.TextBoxStep17 = New System.Windows.Forms.TextBox()
        Me.TextBoxStep16 = New System.Windows.Forms.TextBox()
        Me.TextBoxStep15 = New System.Windows.Forms.TextBox()
        Me.TextBoxStep14 = New System.Windows.Forms.TextBox()
        Me.TextBoxStep13 = New System.Windows.Forms.TextBox()
        Me.TextBoxStep12 = New System.Windows.Forms.TextBox()
        Me.TextBoxStep11 = New System.Windows.Forms.TextBox()
        Me.TextBoxStep10 = New System.Windows.Forms.TextBox()
        Me.TextBoxStep09 = New System.Windows.Forms.TextBox()
        Me.TextBoxStep08 = New System.Windows.Forms.TextBox()
        Me.TextBoxStep07 = New System.Windows.Forms.TextBox()
        Me.TextBoxStep06 = New System.Windows.Forms.TextBox()
        Me.TextBoxStep05 = New System.Windows.Forms.TextBox()
        Me.TextBoxStep04 = New System.Windows.Forms.TextBox()
        Me.TextBoxStep03 = New System.Windows.Forms.TextBox()
        Me.TextBoxStep02 = New System.Windows.Forms.TextBox()
        Me.TextBoxStep01 = New System.Windows.Forms.TextBox()
        Me.Timer4 = New System.Windows.Forms.Timer(Me.components)
        Me.Label33 = New System.Windows.Forms.Label()
        Me.TextBox9 = New System.Windows.Forms.TextBox()
        Me.Label85 = New System.Windows.Forms.Label()
        Me.Label86 = New System.Windows.Forms.Label()
        Me.TextBoxRinnovo = New System.Windows.Forms.TextBox()
        Me.DateTimePickerOnLine = New System.Windows.Forms.DateTimePicker()
        Me.Label87 = New System.Windows.Forms.Label()
        Me.ToolStripMenuItem34 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator41 = New System.Windows.Forms.ToolStripSeparator()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.TextBoxSchedaCliente = New System.Windows.Forms.TextBox()
        Me.MenuStrip.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip
        '
        Me.MenuStrip.BackgroundImage = CType(resources.GetObject("MenuStrip.BackgroundImage"), System.Drawing.Image)
        Me.MenuStrip.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ClientiToolStripMenuItem, Me.SaloneToolStripMenuItem, Me.MerceToolStripMenuItem, Me.MagazzinoToolStripMenuItem, Me.OrdinazioniToolStripMenuItem, Me.FatturazioneToolStripMenuItem1, Me.PreventiviToolStripMenuItem, Me.DatiInterniToolStripMenuItem, Me.ToolStripMenuItem46, Me.ToolStripMenuItem54, Me.AToolStripMenuItem1, Me.AToolStripMenuItem, Me.ClockToolStripMenuItem, Me.AllarmToolStripMenuItem, Me.INetToolStripMenuItem, Me.RegaliToolStripMenuItem, Me.TrovaNuoviClientiToolStripMenuItem})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Padding = New System.Windows.Forms.Padding(8, 2, 0, 2)
        Me.MenuStrip.Size = New System.Drawing.Size(1685, 35)
        Me.MenuStrip.TabIndex = 5
        Me.MenuStrip.Text = "MenuStrip"
        '
        'ClientiToolStripMenuItem
        '
        Me.ClientiToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripSeparator10, Me.ClientiToolStripMenuItem1, Me.AnagraficaDipendentiToolStripMenuItem, Me.AnagraficaFornitoriToolStripMenuItem, Me.AnagraficaRappresentatiToolStripMenuItem, Me.ToolStripSeparator5, Me.SMSToolStripMenuItem, Me.ToolStripSeparator25, Me.RubricaTelefonicaToolStripMenuItem, Me.ScadenzarioToolStripMenuItem, Me.InviaEmailToolStripMenuItem, Me.CalendarioToolStripMenuItem, Me.ToolStripSeparator7, Me.ExitToolStripMenuItem})
        Me.ClientiToolStripMenuItem.Enabled = False
        Me.ClientiToolStripMenuItem.Image = CType(resources.GetObject("ClientiToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ClientiToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ClientiToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.ClientiToolStripMenuItem.Name = "ClientiToolStripMenuItem"
        Me.ClientiToolStripMenuItem.Size = New System.Drawing.Size(104, 31)
        Me.ClientiToolStripMenuItem.Text = "&Gestione"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Image = CType(resources.GetObject("ToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(267, 36)
        Me.ToolStripMenuItem1.Text = "Situazioni Vendite"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(264, 6)
        Me.ToolStripSeparator10.Visible = False
        '
        'ClientiToolStripMenuItem1
        '
        Me.ClientiToolStripMenuItem1.Image = CType(resources.GetObject("ClientiToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.ClientiToolStripMenuItem1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ClientiToolStripMenuItem1.ImageTransparentColor = System.Drawing.Color.White
        Me.ClientiToolStripMenuItem1.Name = "ClientiToolStripMenuItem1"
        Me.ClientiToolStripMenuItem1.Size = New System.Drawing.Size(267, 36)
        Me.ClientiToolStripMenuItem1.Text = "Anagrafica Clienti"
        '
        'AnagraficaDipendentiToolStripMenuItem
        '
        Me.AnagraficaDipendentiToolStripMenuItem.Image = CType(resources.GetObject("AnagraficaDipendentiToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AnagraficaDipendentiToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.AnagraficaDipendentiToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.AnagraficaDipendentiToolStripMenuItem.Name = "AnagraficaDipendentiToolStripMenuItem"
        Me.AnagraficaDipendentiToolStripMenuItem.Size = New System.Drawing.Size(267, 36)
        Me.AnagraficaDipendentiToolStripMenuItem.Text = "Anagrafica Operatori"
        '
        'AnagraficaFornitoriToolStripMenuItem
        '
        Me.AnagraficaFornitoriToolStripMenuItem.Image = CType(resources.GetObject("AnagraficaFornitoriToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AnagraficaFornitoriToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.AnagraficaFornitoriToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.AnagraficaFornitoriToolStripMenuItem.Name = "AnagraficaFornitoriToolStripMenuItem"
        Me.AnagraficaFornitoriToolStripMenuItem.Size = New System.Drawing.Size(267, 36)
        Me.AnagraficaFornitoriToolStripMenuItem.Text = "Anagrafica Fornitori"
        '
        'AnagraficaRappresentatiToolStripMenuItem
        '
        Me.AnagraficaRappresentatiToolStripMenuItem.Image = CType(resources.GetObject("AnagraficaRappresentatiToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AnagraficaRappresentatiToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.AnagraficaRappresentatiToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.AnagraficaRappresentatiToolStripMenuItem.Name = "AnagraficaRappresentatiToolStripMenuItem"
        Me.AnagraficaRappresentatiToolStripMenuItem.Size = New System.Drawing.Size(267, 36)
        Me.AnagraficaRappresentatiToolStripMenuItem.Text = "Anagrafica Rappresentanti"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(264, 6)
        '
        'SMSToolStripMenuItem
        '
        Me.SMSToolStripMenuItem.Image = CType(resources.GetObject("SMSToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SMSToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SMSToolStripMenuItem.Name = "SMSToolStripMenuItem"
        Me.SMSToolStripMenuItem.Size = New System.Drawing.Size(267, 36)
        Me.SMSToolStripMenuItem.Text = "Invio SMS"
        '
        'ToolStripSeparator25
        '
        Me.ToolStripSeparator25.Name = "ToolStripSeparator25"
        Me.ToolStripSeparator25.Size = New System.Drawing.Size(264, 6)
        '
        'RubricaTelefonicaToolStripMenuItem
        '
        Me.RubricaTelefonicaToolStripMenuItem.Image = CType(resources.GetObject("RubricaTelefonicaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RubricaTelefonicaToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.RubricaTelefonicaToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.RubricaTelefonicaToolStripMenuItem.Name = "RubricaTelefonicaToolStripMenuItem"
        Me.RubricaTelefonicaToolStripMenuItem.Size = New System.Drawing.Size(267, 36)
        Me.RubricaTelefonicaToolStripMenuItem.Text = "Rubrica Telefonica"
        '
        'ScadenzarioToolStripMenuItem
        '
        Me.ScadenzarioToolStripMenuItem.Image = CType(resources.GetObject("ScadenzarioToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ScadenzarioToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ScadenzarioToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.ScadenzarioToolStripMenuItem.Name = "ScadenzarioToolStripMenuItem"
        Me.ScadenzarioToolStripMenuItem.Size = New System.Drawing.Size(267, 36)
        Me.ScadenzarioToolStripMenuItem.Text = "Scadenzario"
        '
        'InviaEmailToolStripMenuItem
        '
        Me.InviaEmailToolStripMenuItem.Image = CType(resources.GetObject("InviaEmailToolStripMenuItem.Image"), System.Drawing.Image)
        Me.InviaEmailToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.InviaEmailToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.InviaEmailToolStripMenuItem.Name = "InviaEmailToolStripMenuItem"
        Me.InviaEmailToolStripMenuItem.Size = New System.Drawing.Size(267, 36)
        Me.InviaEmailToolStripMenuItem.Text = "Invia e-mail"
        Me.InviaEmailToolStripMenuItem.Visible = False
        '
        'CalendarioToolStripMenuItem
        '
        Me.CalendarioToolStripMenuItem.Image = CType(resources.GetObject("CalendarioToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CalendarioToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.CalendarioToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.CalendarioToolStripMenuItem.Name = "CalendarioToolStripMenuItem"
        Me.CalendarioToolStripMenuItem.Size = New System.Drawing.Size(267, 36)
        Me.CalendarioToolStripMenuItem.Text = "Calendario"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(264, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Image = CType(resources.GetObject("ExitToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ExitToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ExitToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(267, 36)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'SaloneToolStripMenuItem
        '
        Me.SaloneToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem34, Me.ToolStripSeparator41, Me.SchedaAttivitàToolStripMenuItem, Me.ArchivioSituazioniToolStripMenuItem, Me.ToolStripSeparator37, Me.TipoContattoToolStripMenuItem1, Me.MaterialiToolStripMenuItem1})
        Me.SaloneToolStripMenuItem.Enabled = False
        Me.SaloneToolStripMenuItem.Image = CType(resources.GetObject("SaloneToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SaloneToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SaloneToolStripMenuItem.Name = "SaloneToolStripMenuItem"
        Me.SaloneToolStripMenuItem.Size = New System.Drawing.Size(92, 31)
        Me.SaloneToolStripMenuItem.Text = "&Salone"
        Me.SaloneToolStripMenuItem.Visible = False
        '
        'SchedaAttivitàToolStripMenuItem
        '
        Me.SchedaAttivitàToolStripMenuItem.Image = CType(resources.GetObject("SchedaAttivitàToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SchedaAttivitàToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SchedaAttivitàToolStripMenuItem.Name = "SchedaAttivitàToolStripMenuItem"
        Me.SchedaAttivitàToolStripMenuItem.Size = New System.Drawing.Size(214, 36)
        Me.SchedaAttivitàToolStripMenuItem.Text = "Gestione Attività"
        '
        'ArchivioSituazioniToolStripMenuItem
        '
        Me.ArchivioSituazioniToolStripMenuItem.Image = CType(resources.GetObject("ArchivioSituazioniToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ArchivioSituazioniToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ArchivioSituazioniToolStripMenuItem.Name = "ArchivioSituazioniToolStripMenuItem"
        Me.ArchivioSituazioniToolStripMenuItem.Size = New System.Drawing.Size(214, 36)
        Me.ArchivioSituazioniToolStripMenuItem.Text = "Archivio Situazioni"
        '
        'ToolStripSeparator37
        '
        Me.ToolStripSeparator37.Name = "ToolStripSeparator37"
        Me.ToolStripSeparator37.Size = New System.Drawing.Size(211, 6)
        '
        'TipoContattoToolStripMenuItem1
        '
        Me.TipoContattoToolStripMenuItem1.Image = CType(resources.GetObject("TipoContattoToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.TipoContattoToolStripMenuItem1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TipoContattoToolStripMenuItem1.Name = "TipoContattoToolStripMenuItem1"
        Me.TipoContattoToolStripMenuItem1.Size = New System.Drawing.Size(214, 36)
        Me.TipoContattoToolStripMenuItem1.Text = "Servizi"
        '
        'MaterialiToolStripMenuItem1
        '
        Me.MaterialiToolStripMenuItem1.Image = CType(resources.GetObject("MaterialiToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.MaterialiToolStripMenuItem1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MaterialiToolStripMenuItem1.Name = "MaterialiToolStripMenuItem1"
        Me.MaterialiToolStripMenuItem1.Size = New System.Drawing.Size(214, 36)
        Me.MaterialiToolStripMenuItem1.Text = "Abbonamenti"
        '
        'MerceToolStripMenuItem
        '
        Me.MerceToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ProdottiToolStripMenuItem, Me.ToolStripSeparator17, Me.ToolStripMenuItem11, Me.StoricoVenditeToolStripMenuItem, Me.ToolStripSeparator21, Me.CarrelloToolStripMenuItem, Me.ListaCarrelliToolStripMenuItem, Me.ToolStripSeparator32, Me.NoleggioToolStripMenuItem, Me.ToolStripSeparator34, Me.StampaBarCodeToolStripMenuItem, Me.StoricoMerceToolStripMenuItem, Me.ToolStripSeparator27, Me.StatisticheMerceToolStripMenuItem, Me.StatisticheVenditeToolStripMenuItem, Me.ToolStripMenuItem3, Me.ToolStripSeparator23, Me.RiceraOnLineToolStripMenuItem, Me.ToolStripSeparator14, Me.ToolStripSeparator15, Me.ToolStripSeparator16, Me.ProdottiToolStripMenuItem1})
        Me.MerceToolStripMenuItem.Enabled = False
        Me.MerceToolStripMenuItem.Image = CType(resources.GetObject("MerceToolStripMenuItem.Image"), System.Drawing.Image)
        Me.MerceToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MerceToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.MerceToolStripMenuItem.Name = "MerceToolStripMenuItem"
        Me.MerceToolStripMenuItem.Size = New System.Drawing.Size(100, 31)
        Me.MerceToolStripMenuItem.Text = "&Prodotti"
        '
        'ProdottiToolStripMenuItem
        '
        Me.ProdottiToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem21, Me.ToolStripMenuItem27, Me.ToolStripMenuItem29, Me.ToolStripMenuItem30, Me.ToolStripMenuItem31, Me.ToolStripMenuItem32, Me.ToolStripMenuItem33})
        Me.ProdottiToolStripMenuItem.Image = CType(resources.GetObject("ProdottiToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ProdottiToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ProdottiToolStripMenuItem.Name = "ProdottiToolStripMenuItem"
        Me.ProdottiToolStripMenuItem.Size = New System.Drawing.Size(273, 36)
        Me.ProdottiToolStripMenuItem.Text = "Gestione Prodotti"
        '
        'ToolStripMenuItem21
        '
        Me.ToolStripMenuItem21.Image = CType(resources.GetObject("ToolStripMenuItem21.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem21.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem21.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripMenuItem21.Name = "ToolStripMenuItem21"
        Me.ToolStripMenuItem21.Size = New System.Drawing.Size(237, 34)
        Me.ToolStripMenuItem21.Text = "Carico Prodotti"
        '
        'ToolStripMenuItem27
        '
        Me.ToolStripMenuItem27.Image = CType(resources.GetObject("ToolStripMenuItem27.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem27.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem27.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripMenuItem27.Name = "ToolStripMenuItem27"
        Me.ToolStripMenuItem27.Size = New System.Drawing.Size(237, 34)
        Me.ToolStripMenuItem27.Text = "Carico con Fattura"
        '
        'ToolStripMenuItem29
        '
        Me.ToolStripMenuItem29.Image = CType(resources.GetObject("ToolStripMenuItem29.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem29.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem29.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripMenuItem29.Name = "ToolStripMenuItem29"
        Me.ToolStripMenuItem29.Size = New System.Drawing.Size(237, 34)
        Me.ToolStripMenuItem29.Text = "Modifica Prodotti"
        '
        'ToolStripMenuItem30
        '
        Me.ToolStripMenuItem30.Image = CType(resources.GetObject("ToolStripMenuItem30.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem30.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem30.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripMenuItem30.Name = "ToolStripMenuItem30"
        Me.ToolStripMenuItem30.Size = New System.Drawing.Size(237, 34)
        Me.ToolStripMenuItem30.Text = "Scarico Prodotti"
        '
        'ToolStripMenuItem31
        '
        Me.ToolStripMenuItem31.Image = CType(resources.GetObject("ToolStripMenuItem31.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem31.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem31.Name = "ToolStripMenuItem31"
        Me.ToolStripMenuItem31.Size = New System.Drawing.Size(237, 34)
        Me.ToolStripMenuItem31.Text = "Elimina Prodotti"
        '
        'ToolStripMenuItem32
        '
        Me.ToolStripMenuItem32.Image = CType(resources.GetObject("ToolStripMenuItem32.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem32.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem32.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripMenuItem32.Name = "ToolStripMenuItem32"
        Me.ToolStripMenuItem32.Size = New System.Drawing.Size(237, 34)
        Me.ToolStripMenuItem32.Text = "Spostamento Prodotti"
        '
        'ToolStripMenuItem33
        '
        Me.ToolStripMenuItem33.Image = CType(resources.GetObject("ToolStripMenuItem33.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem33.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem33.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripMenuItem33.Name = "ToolStripMenuItem33"
        Me.ToolStripMenuItem33.Size = New System.Drawing.Size(237, 34)
        Me.ToolStripMenuItem33.Text = "Ricerca Prodotti"
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        Me.ToolStripSeparator17.Size = New System.Drawing.Size(270, 6)
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Image = CType(resources.GetObject("ToolStripMenuItem11.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem11.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(273, 36)
        Me.ToolStripMenuItem11.Text = "Vendita"
        '
        'StoricoVenditeToolStripMenuItem
        '
        Me.StoricoVenditeToolStripMenuItem.Image = CType(resources.GetObject("StoricoVenditeToolStripMenuItem.Image"), System.Drawing.Image)
        Me.StoricoVenditeToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.StoricoVenditeToolStripMenuItem.Name = "StoricoVenditeToolStripMenuItem"
        Me.StoricoVenditeToolStripMenuItem.Size = New System.Drawing.Size(273, 36)
        Me.StoricoVenditeToolStripMenuItem.Text = "Storico Vendite"
        '
        'ToolStripSeparator21
        '
        Me.ToolStripSeparator21.Name = "ToolStripSeparator21"
        Me.ToolStripSeparator21.Size = New System.Drawing.Size(270, 6)
        '
        'CarrelloToolStripMenuItem
        '
        Me.CarrelloToolStripMenuItem.Image = CType(resources.GetObject("CarrelloToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CarrelloToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.CarrelloToolStripMenuItem.Name = "CarrelloToolStripMenuItem"
        Me.CarrelloToolStripMenuItem.Size = New System.Drawing.Size(273, 36)
        Me.CarrelloToolStripMenuItem.Text = "Carrello"
        '
        'ListaCarrelliToolStripMenuItem
        '
        Me.ListaCarrelliToolStripMenuItem.Image = CType(resources.GetObject("ListaCarrelliToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ListaCarrelliToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ListaCarrelliToolStripMenuItem.Name = "ListaCarrelliToolStripMenuItem"
        Me.ListaCarrelliToolStripMenuItem.Size = New System.Drawing.Size(273, 36)
        Me.ListaCarrelliToolStripMenuItem.Text = "Lista Carrelli"
        '
        'ToolStripSeparator32
        '
        Me.ToolStripSeparator32.Name = "ToolStripSeparator32"
        Me.ToolStripSeparator32.Size = New System.Drawing.Size(270, 6)
        '
        'NoleggioToolStripMenuItem
        '
        Me.NoleggioToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GestionePuntiDiNoleggioToolStripMenuItem, Me.ProdottiPerNoleggioToolStripMenuItem, Me.GestioneNoleggioToolStripMenuItem})
        Me.NoleggioToolStripMenuItem.Image = CType(resources.GetObject("NoleggioToolStripMenuItem.Image"), System.Drawing.Image)
        Me.NoleggioToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.NoleggioToolStripMenuItem.Name = "NoleggioToolStripMenuItem"
        Me.NoleggioToolStripMenuItem.Size = New System.Drawing.Size(273, 36)
        Me.NoleggioToolStripMenuItem.Text = "Noleggio"
        '
        'GestionePuntiDiNoleggioToolStripMenuItem
        '
        Me.GestionePuntiDiNoleggioToolStripMenuItem.Image = CType(resources.GetObject("GestionePuntiDiNoleggioToolStripMenuItem.Image"), System.Drawing.Image)
        Me.GestionePuntiDiNoleggioToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.GestionePuntiDiNoleggioToolStripMenuItem.Name = "GestionePuntiDiNoleggioToolStripMenuItem"
        Me.GestionePuntiDiNoleggioToolStripMenuItem.Size = New System.Drawing.Size(236, 32)
        Me.GestionePuntiDiNoleggioToolStripMenuItem.Text = "Punti di Noleggio"
        '
        'ProdottiPerNoleggioToolStripMenuItem
        '
        Me.ProdottiPerNoleggioToolStripMenuItem.Image = CType(resources.GetObject("ProdottiPerNoleggioToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ProdottiPerNoleggioToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ProdottiPerNoleggioToolStripMenuItem.Name = "ProdottiPerNoleggioToolStripMenuItem"
        Me.ProdottiPerNoleggioToolStripMenuItem.Size = New System.Drawing.Size(236, 32)
        Me.ProdottiPerNoleggioToolStripMenuItem.Text = "Prodotti per Noleggio"
        '
        'GestioneNoleggioToolStripMenuItem
        '
        Me.GestioneNoleggioToolStripMenuItem.Image = CType(resources.GetObject("GestioneNoleggioToolStripMenuItem.Image"), System.Drawing.Image)
        Me.GestioneNoleggioToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.GestioneNoleggioToolStripMenuItem.Name = "GestioneNoleggioToolStripMenuItem"
        Me.GestioneNoleggioToolStripMenuItem.Size = New System.Drawing.Size(236, 32)
        Me.GestioneNoleggioToolStripMenuItem.Text = "Situazione Noleggio"
        '
        'ToolStripSeparator34
        '
        Me.ToolStripSeparator34.Name = "ToolStripSeparator34"
        Me.ToolStripSeparator34.Size = New System.Drawing.Size(270, 6)
        '
        'StampaBarCodeToolStripMenuItem
        '
        Me.StampaBarCodeToolStripMenuItem.Image = CType(resources.GetObject("StampaBarCodeToolStripMenuItem.Image"), System.Drawing.Image)
        Me.StampaBarCodeToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.StampaBarCodeToolStripMenuItem.Name = "StampaBarCodeToolStripMenuItem"
        Me.StampaBarCodeToolStripMenuItem.Size = New System.Drawing.Size(273, 36)
        Me.StampaBarCodeToolStripMenuItem.Text = "Coda di Stampa Bar Code"
        '
        'StoricoMerceToolStripMenuItem
        '
        Me.StoricoMerceToolStripMenuItem.Image = CType(resources.GetObject("StoricoMerceToolStripMenuItem.Image"), System.Drawing.Image)
        Me.StoricoMerceToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.StoricoMerceToolStripMenuItem.Name = "StoricoMerceToolStripMenuItem"
        Me.StoricoMerceToolStripMenuItem.Size = New System.Drawing.Size(273, 36)
        Me.StoricoMerceToolStripMenuItem.Text = "Storico Merce"
        '
        'ToolStripSeparator27
        '
        Me.ToolStripSeparator27.Name = "ToolStripSeparator27"
        Me.ToolStripSeparator27.Size = New System.Drawing.Size(270, 6)
        '
        'StatisticheMerceToolStripMenuItem
        '
        Me.StatisticheMerceToolStripMenuItem.Image = CType(resources.GetObject("StatisticheMerceToolStripMenuItem.Image"), System.Drawing.Image)
        Me.StatisticheMerceToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.StatisticheMerceToolStripMenuItem.Name = "StatisticheMerceToolStripMenuItem"
        Me.StatisticheMerceToolStripMenuItem.Size = New System.Drawing.Size(273, 36)
        Me.StatisticheMerceToolStripMenuItem.Text = "Statistiche Merce"
        '
        'StatisticheVenditeToolStripMenuItem
        '
        Me.StatisticheVenditeToolStripMenuItem.Image = CType(resources.GetObject("StatisticheVenditeToolStripMenuItem.Image"), System.Drawing.Image)
        Me.StatisticheVenditeToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.StatisticheVenditeToolStripMenuItem.Name = "StatisticheVenditeToolStripMenuItem"
        Me.StatisticheVenditeToolStripMenuItem.Size = New System.Drawing.Size(273, 36)
        Me.StatisticheVenditeToolStripMenuItem.Text = "Marketing && Statistiche"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GestioneOfferteToolStripMenuItem, Me.NuovoVolantinoToolStripMenuItem})
        Me.ToolStripMenuItem3.Image = CType(resources.GetObject("ToolStripMenuItem3.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(273, 36)
        Me.ToolStripMenuItem3.Text = "Volantini Promozionali"
        '
        'GestioneOfferteToolStripMenuItem
        '
        Me.GestioneOfferteToolStripMenuItem.Image = CType(resources.GetObject("GestioneOfferteToolStripMenuItem.Image"), System.Drawing.Image)
        Me.GestioneOfferteToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.GestioneOfferteToolStripMenuItem.Name = "GestioneOfferteToolStripMenuItem"
        Me.GestioneOfferteToolStripMenuItem.Size = New System.Drawing.Size(211, 32)
        Me.GestioneOfferteToolStripMenuItem.Text = "Gestione Offerte"
        '
        'NuovoVolantinoToolStripMenuItem
        '
        Me.NuovoVolantinoToolStripMenuItem.Image = CType(resources.GetObject("NuovoVolantinoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.NuovoVolantinoToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.NuovoVolantinoToolStripMenuItem.Name = "NuovoVolantinoToolStripMenuItem"
        Me.NuovoVolantinoToolStripMenuItem.Size = New System.Drawing.Size(211, 32)
        Me.NuovoVolantinoToolStripMenuItem.Text = "Gestione Volantini"
        '
        'ToolStripSeparator23
        '
        Me.ToolStripSeparator23.Name = "ToolStripSeparator23"
        Me.ToolStripSeparator23.Size = New System.Drawing.Size(270, 6)
        '
        'RiceraOnLineToolStripMenuItem
        '
        Me.RiceraOnLineToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SelReteToolStripMenuItem, Me.CercaNellaReteToolStripMenuItem, Me.SincronizzaReteToolStripMenuItem})
        Me.RiceraOnLineToolStripMenuItem.Image = CType(resources.GetObject("RiceraOnLineToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RiceraOnLineToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.RiceraOnLineToolStripMenuItem.Name = "RiceraOnLineToolStripMenuItem"
        Me.RiceraOnLineToolStripMenuItem.Size = New System.Drawing.Size(273, 36)
        Me.RiceraOnLineToolStripMenuItem.Text = "Ricerca On Line"
        '
        'SelReteToolStripMenuItem
        '
        Me.SelReteToolStripMenuItem.Image = CType(resources.GetObject("SelReteToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SelReteToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SelReteToolStripMenuItem.Name = "SelReteToolStripMenuItem"
        Me.SelReteToolStripMenuItem.Size = New System.Drawing.Size(199, 32)
        Me.SelReteToolStripMenuItem.Text = "Seleziona Rete"
        '
        'CercaNellaReteToolStripMenuItem
        '
        Me.CercaNellaReteToolStripMenuItem.Image = CType(resources.GetObject("CercaNellaReteToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CercaNellaReteToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.CercaNellaReteToolStripMenuItem.Name = "CercaNellaReteToolStripMenuItem"
        Me.CercaNellaReteToolStripMenuItem.Size = New System.Drawing.Size(199, 32)
        Me.CercaNellaReteToolStripMenuItem.Text = "Cerca nella Rete"
        '
        'SincronizzaReteToolStripMenuItem
        '
        Me.SincronizzaReteToolStripMenuItem.Image = CType(resources.GetObject("SincronizzaReteToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SincronizzaReteToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SincronizzaReteToolStripMenuItem.Name = "SincronizzaReteToolStripMenuItem"
        Me.SincronizzaReteToolStripMenuItem.Size = New System.Drawing.Size(199, 32)
        Me.SincronizzaReteToolStripMenuItem.Text = "Sincronizza Rete"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(270, 6)
        Me.ToolStripSeparator14.Visible = False
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(270, 6)
        Me.ToolStripSeparator15.Visible = False
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.InitializeComponentPart2()
        Me.InitializeComponentPart3()
        Me.InitializeComponentPart4()
    End Sub

End Class
