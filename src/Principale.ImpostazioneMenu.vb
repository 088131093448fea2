Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Drawing.Color
Imports System.Security.Cryptography
Imports MySql.Data.MySqlClient
Imports Microsoft.Office.Interop

Partial Public Class Principale
    Inherits System.Windows.Forms.Form

#Region " ================ Subroutines di Inizializzazione Maschera"
#Region " ======Codice generato in automatico da Visual Studio 2005 per la creazione dei controlli"
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Principale))
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(270, 6)
        Me.ToolStripSeparator16.Visible = False
        Me.ProdottiToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AnagraficaTessereToolStripMenuItem, Me.GestioneCardToolStripMenuItem, Me.ImpostazioniToolStripMenuItem, Me.ToolStripSeparator35, Me.TessereMasterToolStripMenuItem})
        Me.ProdottiToolStripMenuItem1.Image = CType(resources.GetObject("ProdottiToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.ProdottiToolStripMenuItem1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ProdottiToolStripMenuItem1.Name = "ProdottiToolStripMenuItem1"
        Me.ProdottiToolStripMenuItem1.Size = New System.Drawing.Size(273, 36)
        Me.ProdottiToolStripMenuItem1.Text = "Tessere Fidelity"
        '
        'AnagraficaTessereToolStripMenuItem
        '
        Me.AnagraficaTessereToolStripMenuItem.Image = CType(resources.GetObject("AnagraficaTessereToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AnagraficaTessereToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.AnagraficaTessereToolStripMenuItem.Name = "AnagraficaTessereToolStripMenuItem"
        Me.AnagraficaTessereToolStripMenuItem.Size = New System.Drawing.Size(215, 32)
        Me.AnagraficaTessereToolStripMenuItem.Text = "Anagrafica Tessere"
        '
        'GestioneCardToolStripMenuItem
        '
        Me.GestioneCardToolStripMenuItem.Image = CType(resources.GetObject("GestioneCardToolStripMenuItem.Image"), System.Drawing.Image)
        Me.GestioneCardToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.GestioneCardToolStripMenuItem.Name = "GestioneCardToolStripMenuItem"
        Me.GestioneCardToolStripMenuItem.Size = New System.Drawing.Size(215, 32)
        Me.GestioneCardToolStripMenuItem.Text = "Gestione Tessere"
        '
        'ImpostazioniToolStripMenuItem
        '
        Me.ImpostazioniToolStripMenuItem.Image = CType(resources.GetObject("ImpostazioniToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ImpostazioniToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ImpostazioniToolStripMenuItem.Name = "ImpostazioniToolStripMenuItem"
        Me.ImpostazioniToolStripMenuItem.Size = New System.Drawing.Size(215, 32)
        Me.ImpostazioniToolStripMenuItem.Text = "Impostazioni"
        '
        'ToolStripSeparator35
        '
        Me.ToolStripSeparator35.Name = "ToolStripSeparator35"
        Me.ToolStripSeparator35.Size = New System.Drawing.Size(212, 6)
        '
        'TessereMasterToolStripMenuItem
        '
        Me.TessereMasterToolStripMenuItem.Image = CType(resources.GetObject("TessereMasterToolStripMenuItem.Image"), System.Drawing.Image)
        Me.TessereMasterToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TessereMasterToolStripMenuItem.Name = "TessereMasterToolStripMenuItem"
        Me.TessereMasterToolStripMenuItem.Size = New System.Drawing.Size(215, 32)
        Me.TessereMasterToolStripMenuItem.Text = "Tessere Master"
        '
        'MagazzinoToolStripMenuItem
        '
        Me.MagazzinoToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InserisciMagazzinoToolStripMenuItem, Me.ModificaMagazzinoToolStripMenuItem, Me.CancellaMagazzinoToolStripMenuItem, Me.ToolStripSeparator11, Me.InventarioMagazzinoToolStripMenuItem})
        Me.MagazzinoToolStripMenuItem.Enabled = False
        Me.MagazzinoToolStripMenuItem.Image = CType(resources.GetObject("MagazzinoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.MagazzinoToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MagazzinoToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.MagazzinoToolStripMenuItem.Name = "MagazzinoToolStripMenuItem"
        Me.MagazzinoToolStripMenuItem.Size = New System.Drawing.Size(119, 31)
        Me.MagazzinoToolStripMenuItem.Text = "M&agazzino"
        '
        'InserisciMagazzinoToolStripMenuItem
        '
        Me.InserisciMagazzinoToolStripMenuItem.Image = CType(resources.GetObject("InserisciMagazzinoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.InserisciMagazzinoToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.InserisciMagazzinoToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.InserisciMagazzinoToolStripMenuItem.Name = "InserisciMagazzinoToolStripMenuItem"
        Me.InserisciMagazzinoToolStripMenuItem.Size = New System.Drawing.Size(228, 34)
        Me.InserisciMagazzinoToolStripMenuItem.Text = "Inserisci Magazzino"
        '
        'ModificaMagazzinoToolStripMenuItem
        '
        Me.ModificaMagazzinoToolStripMenuItem.Image = CType(resources.GetObject("ModificaMagazzinoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ModificaMagazzinoToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ModificaMagazzinoToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.ModificaMagazzinoToolStripMenuItem.Name = "ModificaMagazzinoToolStripMenuItem"
        Me.ModificaMagazzinoToolStripMenuItem.Size = New System.Drawing.Size(228, 34)
        Me.ModificaMagazzinoToolStripMenuItem.Text = "Modifica Magazzino"
        '
        'CancellaMagazzinoToolStripMenuItem
        '
        Me.CancellaMagazzinoToolStripMenuItem.Image = CType(resources.GetObject("CancellaMagazzinoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CancellaMagazzinoToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.CancellaMagazzinoToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.CancellaMagazzinoToolStripMenuItem.Name = "CancellaMagazzinoToolStripMenuItem"
        Me.CancellaMagazzinoToolStripMenuItem.Size = New System.Drawing.Size(228, 34)
        Me.CancellaMagazzinoToolStripMenuItem.Text = "Cancella Magazzino"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(225, 6)
        '
        'InventarioMagazzinoToolStripMenuItem
        '
        Me.InventarioMagazzinoToolStripMenuItem.Image = CType(resources.GetObject("InventarioMagazzinoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.InventarioMagazzinoToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.InventarioMagazzinoToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.InventarioMagazzinoToolStripMenuItem.Name = "InventarioMagazzinoToolStripMenuItem"
        Me.InventarioMagazzinoToolStripMenuItem.Size = New System.Drawing.Size(228, 34)
        Me.InventarioMagazzinoToolStripMenuItem.Text = "Inventario"
        '
        'OrdinazioniToolStripMenuItem
        '
        Me.OrdinazioniToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NuovaOrdinazioneToolStripMenuItem, Me.ModificaOrdinazioneToolStripMenuItem, Me.CancellaOrdinazioneToolStripMenuItem, Me.ListaOrdinazioniToolStripMenuItem, Me.ToolStripSeparator26, Me.MerceOrdinataToolStripMenuItem, Me.ToolStripSeparator47, Me.EcommerceToolStripMenuItem})
        Me.OrdinazioniToolStripMenuItem.Enabled = False
        Me.OrdinazioniToolStripMenuItem.Image = CType(resources.GetObject("OrdinazioniToolStripMenuItem.Image"), System.Drawing.Image)
        Me.OrdinazioniToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.OrdinazioniToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.OrdinazioniToolStripMenuItem.Name = "OrdinazioniToolStripMenuItem"
        Me.OrdinazioniToolStripMenuItem.Size = New System.Drawing.Size(121, 31)
        Me.OrdinazioniToolStripMenuItem.Text = "O&rdinazioni"
        '
        'NuovaOrdinazioneToolStripMenuItem
        '
        Me.NuovaOrdinazioneToolStripMenuItem.Image = CType(resources.GetObject("NuovaOrdinazioneToolStripMenuItem.Image"), System.Drawing.Image)
        Me.NuovaOrdinazioneToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.NuovaOrdinazioneToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.NuovaOrdinazioneToolStripMenuItem.Name = "NuovaOrdinazioneToolStripMenuItem"
        Me.NuovaOrdinazioneToolStripMenuItem.Size = New System.Drawing.Size(239, 34)
        Me.NuovaOrdinazioneToolStripMenuItem.Text = "Nuova Ordinazione"
        '
        'ModificaOrdinazioneToolStripMenuItem
        '
        Me.ModificaOrdinazioneToolStripMenuItem.Image = CType(resources.GetObject("ModificaOrdinazioneToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ModificaOrdinazioneToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ModificaOrdinazioneToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.ModificaOrdinazioneToolStripMenuItem.Name = "ModificaOrdinazioneToolStripMenuItem"
        Me.ModificaOrdinazioneToolStripMenuItem.Size = New System.Drawing.Size(239, 34)
        Me.ModificaOrdinazioneToolStripMenuItem.Text = "Revisione Ordinazione"
        '
        'CancellaOrdinazioneToolStripMenuItem
        '
        Me.CancellaOrdinazioneToolStripMenuItem.Image = CType(resources.GetObject("CancellaOrdinazioneToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CancellaOrdinazioneToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.CancellaOrdinazioneToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.CancellaOrdinazioneToolStripMenuItem.Name = "CancellaOrdinazioneToolStripMenuItem"
        Me.CancellaOrdinazioneToolStripMenuItem.Size = New System.Drawing.Size(239, 34)
        Me.CancellaOrdinazioneToolStripMenuItem.Text = "Cancella Ordinazione"
        '
        'ListaOrdinazioniToolStripMenuItem
        '
        Me.ListaOrdinazioniToolStripMenuItem.Image = CType(resources.GetObject("ListaOrdinazioniToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ListaOrdinazioniToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ListaOrdinazioniToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.ListaOrdinazioniToolStripMenuItem.Name = "ListaOrdinazioniToolStripMenuItem"
        Me.ListaOrdinazioniToolStripMenuItem.Size = New System.Drawing.Size(239, 34)
        Me.ListaOrdinazioniToolStripMenuItem.Text = "Lista Ordinazioni"
        '
        'ToolStripSeparator26
        '
        Me.ToolStripSeparator26.Name = "ToolStripSeparator26"
        Me.ToolStripSeparator26.Size = New System.Drawing.Size(236, 6)
        '
        'MerceOrdinataToolStripMenuItem
        '
        Me.MerceOrdinataToolStripMenuItem.Image = CType(resources.GetObject("MerceOrdinataToolStripMenuItem.Image"), System.Drawing.Image)
        Me.MerceOrdinataToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MerceOrdinataToolStripMenuItem.Name = "MerceOrdinataToolStripMenuItem"
        Me.MerceOrdinataToolStripMenuItem.Size = New System.Drawing.Size(239, 34)
        Me.MerceOrdinataToolStripMenuItem.Text = "Merce Ordinata"
        '
        'ToolStripSeparator47
        '
        Me.ToolStripSeparator47.Name = "ToolStripSeparator47"
        Me.ToolStripSeparator47.Size = New System.Drawing.Size(236, 6)
        '
        'EcommerceToolStripMenuItem
        '
        Me.EcommerceToolStripMenuItem.Image = CType(resources.GetObject("EcommerceToolStripMenuItem.Image"), System.Drawing.Image)
        Me.EcommerceToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.EcommerceToolStripMenuItem.Name = "EcommerceToolStripMenuItem"
        Me.EcommerceToolStripMenuItem.Size = New System.Drawing.Size(239, 34)
        Me.EcommerceToolStripMenuItem.Text = "e-commerce"
        '
        'FatturazioneToolStripMenuItem1
        '
        Me.FatturazioneToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DatiFatturazioneToolStripMenuItem, Me.ToolStripSeparator13, Me.FatturaToolStripMenuItem, Me.ToolStripSeparator18, Me.ToolStripMenuItem6, Me.ToolStripSeparator4, Me.DDTToolStripMenuItem, Me.ToolStripSeparator24, Me.NumerazioniDateToolStripMenuItem, Me.ToolStripSeparator3, Me.PrimaNotaToolStripMenuItem, Me.ToolStripSeparator30, Me.ProtocolloToolStripMenuItem, Me.ToolStripSeparator33, Me.ContrattiToolStripMenuItem})
        Me.FatturazioneToolStripMenuItem1.Enabled = False
        Me.FatturazioneToolStripMenuItem1.Image = CType(resources.GetObject("FatturazioneToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.FatturazioneToolStripMenuItem1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.FatturazioneToolStripMenuItem1.ImageTransparentColor = System.Drawing.Color.White
        Me.FatturazioneToolStripMenuItem1.Name = "FatturazioneToolStripMenuItem1"
        Me.FatturazioneToolStripMenuItem1.Size = New System.Drawing.Size(117, 31)
        Me.FatturazioneToolStripMenuItem1.Text = "&Contabilità"
        '
        'DatiFatturazioneToolStripMenuItem
        '
        Me.DatiFatturazioneToolStripMenuItem.Image = CType(resources.GetObject("DatiFatturazioneToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DatiFatturazioneToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.DatiFatturazioneToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.DatiFatturazioneToolStripMenuItem.Name = "DatiFatturazioneToolStripMenuItem"
        Me.DatiFatturazioneToolStripMenuItem.Size = New System.Drawing.Size(214, 34)
        Me.DatiFatturazioneToolStripMenuItem.Text = "Dati Societari"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(211, 6)
        '
        'FatturaToolStripMenuItem
        '
        Me.FatturaToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EmesseToolStripMenuItem, Me.RicevuteToolStripMenuItem, Me.FatturazioneElettronicaToolStripMenuItem, Me.ToolStripMenuItem2})
        Me.FatturaToolStripMenuItem.Image = CType(resources.GetObject("FatturaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.FatturaToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.FatturaToolStripMenuItem.Name = "FatturaToolStripMenuItem"
        Me.FatturaToolStripMenuItem.Size = New System.Drawing.Size(214, 34)
        Me.FatturaToolStripMenuItem.Text = "Fatture"
        '
        'EmesseToolStripMenuItem
        '
        Me.EmesseToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem12, Me.ToolStripMenuItem13, Me.ToolStripMenuItem14, Me.ToolStripMenuItem15})
        Me.EmesseToolStripMenuItem.Image = CType(resources.GetObject("EmesseToolStripMenuItem.Image"), System.Drawing.Image)
        Me.EmesseToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.EmesseToolStripMenuItem.Name = "EmesseToolStripMenuItem"
        Me.EmesseToolStripMenuItem.Size = New System.Drawing.Size(248, 34)
        Me.EmesseToolStripMenuItem.Text = "Emesse"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Image = CType(resources.GetObject("ToolStripMenuItem12.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem12.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(200, 34)
        Me.ToolStripMenuItem12.Text = "Emetti Fattura"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Image = CType(resources.GetObject("ToolStripMenuItem13.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem13.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Size = New System.Drawing.Size(200, 34)
        Me.ToolStripMenuItem13.Text = "Modifica Fattura"
        '
        'ToolStripMenuItem14
        '
        Me.ToolStripMenuItem14.Image = CType(resources.GetObject("ToolStripMenuItem14.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem14.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        Me.ToolStripMenuItem14.Size = New System.Drawing.Size(200, 34)
        Me.ToolStripMenuItem14.Text = "Cancella Fattura"
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.Image = CType(resources.GetObject("ToolStripMenuItem15.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem15.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        Me.ToolStripMenuItem15.Size = New System.Drawing.Size(200, 34)
        Me.ToolStripMenuItem15.Text = "Lista Fatture"
        '
        'RicevuteToolStripMenuItem
        '
        Me.RicevuteToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem16, Me.ToolStripMenuItem17, Me.ToolStripMenuItem18, Me.ToolStripMenuItem19})
        Me.RicevuteToolStripMenuItem.Image = CType(resources.GetObject("RicevuteToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RicevuteToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.RicevuteToolStripMenuItem.Name = "RicevuteToolStripMenuItem"
        Me.RicevuteToolStripMenuItem.Size = New System.Drawing.Size(248, 34)
        Me.RicevuteToolStripMenuItem.Text = "Ricevute"
        '
        'ToolStripMenuItem16
        '
        Me.ToolStripMenuItem16.Image = CType(resources.GetObject("ToolStripMenuItem16.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem16.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem16.Name = "ToolStripMenuItem16"
        Me.ToolStripMenuItem16.Size = New System.Drawing.Size(200, 34)
        Me.ToolStripMenuItem16.Text = "Registra Fattura"
        '
        'ToolStripMenuItem17
        '
        Me.ToolStripMenuItem17.Image = CType(resources.GetObject("ToolStripMenuItem17.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem17.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem17.Name = "ToolStripMenuItem17"
        Me.ToolStripMenuItem17.Size = New System.Drawing.Size(200, 34)
        Me.ToolStripMenuItem17.Text = "Modifica Fattura"
        '
        'ToolStripMenuItem18
        '
        Me.ToolStripMenuItem18.Image = CType(resources.GetObject("ToolStripMenuItem18.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem18.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem18.Name = "ToolStripMenuItem18"
        Me.ToolStripMenuItem18.Size = New System.Drawing.Size(200, 34)
        Me.ToolStripMenuItem18.Text = "Cancella Fattura"
        '
        'ToolStripMenuItem19
        '
        Me.ToolStripMenuItem19.Image = CType(resources.GetObject("ToolStripMenuItem19.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem19.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem19.Name = "ToolStripMenuItem19"
        Me.ToolStripMenuItem19.Size = New System.Drawing.Size(200, 34)
        Me.ToolStripMenuItem19.Text = "Lista Fatture"
        '
        'FatturazioneElettronicaToolStripMenuItem
        '
        Me.FatturazioneElettronicaToolStripMenuItem.Image = CType(resources.GetObject("FatturazioneElettronicaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.FatturazioneElettronicaToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.FatturazioneElettronicaToolStripMenuItem.Name = "FatturazioneElettronicaToolStripMenuItem"
        Me.FatturazioneElettronicaToolStripMenuItem.Size = New System.Drawing.Size(248, 34)
        Me.FatturazioneElettronicaToolStripMenuItem.Text = "Fatturazione Elettronica"
        Me.FatturazioneElettronicaToolStripMenuItem.Visible = False
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FatturazioneElettRapidaV12ToolStripMenuItem, Me.ToolStripSeparator40, Me.FattureElettronichePAToolStripMenuItem, Me.FattureElettronichePRToolStripMenuItem, Me.ToolStripSeparator39, Me.VecchieFtPAV11ToolStripMenuItem})
        Me.ToolStripMenuItem2.Image = CType(resources.GetObject("ToolStripMenuItem2.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(248, 34)
        Me.ToolStripMenuItem2.Text = "Fatture Elettroniche"
        '
        'FatturazioneElettRapidaV12ToolStripMenuItem
        '
        Me.FatturazioneElettRapidaV12ToolStripMenuItem.Image = CType(resources.GetObject("FatturazioneElettRapidaV12ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.FatturazioneElettRapidaV12ToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.FatturazioneElettRapidaV12ToolStripMenuItem.Name = "FatturazioneElettRapidaV12ToolStripMenuItem"
        Me.FatturazioneElettRapidaV12ToolStripMenuItem.Size = New System.Drawing.Size(297, 32)
        Me.FatturazioneElettRapidaV12ToolStripMenuItem.Text = "Fatturazione Elett. Rapida v1.2"
        '
        'ToolStripSeparator40
        '
        Me.ToolStripSeparator40.Name = "ToolStripSeparator40"
        Me.ToolStripSeparator40.Size = New System.Drawing.Size(294, 6)
        '
        'FattureElettronichePAToolStripMenuItem
        '
        Me.FattureElettronichePAToolStripMenuItem.Image = CType(resources.GetObject("FattureElettronichePAToolStripMenuItem.Image"), System.Drawing.Image)
        Me.FattureElettronichePAToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.FattureElettronichePAToolStripMenuItem.Name = "FattureElettronichePAToolStripMenuItem"
        Me.FattureElettronichePAToolStripMenuItem.Size = New System.Drawing.Size(297, 32)
        Me.FattureElettronichePAToolStripMenuItem.Text = "Fatture Elettroniche PA v1.2"
        '
        'FattureElettronichePRToolStripMenuItem
        '
        Me.FattureElettronichePRToolStripMenuItem.Image = CType(resources.GetObject("FattureElettronichePRToolStripMenuItem.Image"), System.Drawing.Image)
        Me.FattureElettronichePRToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.FattureElettronichePRToolStripMenuItem.Name = "FattureElettronichePRToolStripMenuItem"
        Me.FattureElettronichePRToolStripMenuItem.Size = New System.Drawing.Size(297, 32)
        Me.FattureElettronichePRToolStripMenuItem.Text = "Fatture Elettroniche PR v1.2"
        '
        'ToolStripSeparator39
        '
        Me.ToolStripSeparator39.Name = "ToolStripSeparator39"
        Me.ToolStripSeparator39.Size = New System.Drawing.Size(294, 6)
        '
        'VecchieFtPAV11ToolStripMenuItem
        '
        Me.VecchieFtPAV11ToolStripMenuItem.Image = CType(resources.GetObject("VecchieFtPAV11ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.VecchieFtPAV11ToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.VecchieFtPAV11ToolStripMenuItem.Name = "VecchieFtPAV11ToolStripMenuItem"
        Me.VecchieFtPAV11ToolStripMenuItem.Size = New System.Drawing.Size(297, 32)
        Me.VecchieFtPAV11ToolStripMenuItem.Text = "Vecchie FtPA v1.1 (fino al 2016)"
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        Me.ToolStripSeparator18.Size = New System.Drawing.Size(211, 6)
        Me.ToolStripSeparator18.Visible = False
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem7, Me.ToolStripMenuItem8, Me.ToolStripMenuItem9, Me.ToolStripMenuItem10})
        Me.ToolStripMenuItem6.Image = CType(resources.GetObject("ToolStripMenuItem6.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem6.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(214, 34)
        Me.ToolStripMenuItem6.Text = "Ricevute Fiscali"
        Me.ToolStripMenuItem6.Visible = False
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Image = CType(resources.GetObject("ToolStripMenuItem7.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem7.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(258, 34)
        Me.ToolStripMenuItem7.Text = "Emetti Ricevuta Fiscale"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Image = CType(resources.GetObject("ToolStripMenuItem8.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem8.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(258, 34)
        Me.ToolStripMenuItem8.Text = "Modifica Ricevuta Fiscale"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Image = CType(resources.GetObject("ToolStripMenuItem9.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem9.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(258, 34)
        Me.ToolStripMenuItem9.Text = "Cancella Ricevuta Fiscale"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Image = CType(resources.GetObject("ToolStripMenuItem10.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem10.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(258, 34)
        Me.ToolStripMenuItem10.Text = "Lista Ricevute Fiscali"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(211, 6)
        '
        'DDTToolStripMenuItem
        '
        Me.DDTToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EmettiToolStripMenuItem, Me.ModificaToolStripMenuItem, Me.CancellaToolStripMenuItem, Me.ListaToolStripMenuItem})
        Me.DDTToolStripMenuItem.Image = CType(resources.GetObject("DDTToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DDTToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.DDTToolStripMenuItem.Name = "DDTToolStripMenuItem"
        Me.DDTToolStripMenuItem.Size = New System.Drawing.Size(214, 34)
        Me.DDTToolStripMenuItem.Text = "DDT"
        '
        'EmettiToolStripMenuItem
        '
        Me.EmettiToolStripMenuItem.Image = CType(resources.GetObject("EmettiToolStripMenuItem.Image"), System.Drawing.Image)
        Me.EmettiToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.EmettiToolStripMenuItem.Name = "EmettiToolStripMenuItem"
        Me.EmettiToolStripMenuItem.Size = New System.Drawing.Size(146, 32)
        Me.EmettiToolStripMenuItem.Text = "Emetti"
        '
        'ModificaToolStripMenuItem
        '
        Me.ModificaToolStripMenuItem.Image = CType(resources.GetObject("ModificaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ModificaToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ModificaToolStripMenuItem.Name = "ModificaToolStripMenuItem"
        Me.ModificaToolStripMenuItem.Size = New System.Drawing.Size(146, 32)
        Me.ModificaToolStripMenuItem.Text = "Modifica"
        '
        'CancellaToolStripMenuItem
        '
        Me.CancellaToolStripMenuItem.Image = CType(resources.GetObject("CancellaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CancellaToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.CancellaToolStripMenuItem.Name = "CancellaToolStripMenuItem"
        Me.CancellaToolStripMenuItem.Size = New System.Drawing.Size(146, 32)
        Me.CancellaToolStripMenuItem.Text = "Cancella"
        '
        'ListaToolStripMenuItem
        '
        Me.ListaToolStripMenuItem.Image = CType(resources.GetObject("ListaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ListaToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ListaToolStripMenuItem.Name = "ListaToolStripMenuItem"
        Me.ListaToolStripMenuItem.Size = New System.Drawing.Size(146, 32)
        Me.ListaToolStripMenuItem.Text = "Lista"
        '
        'ToolStripSeparator24
        '
        Me.ToolStripSeparator24.Name = "ToolStripSeparator24"
        Me.ToolStripSeparator24.Size = New System.Drawing.Size(211, 6)
        '
        'NumerazioniDateToolStripMenuItem
        '
        Me.NumerazioniDateToolStripMenuItem.Image = CType(resources.GetObject("NumerazioniDateToolStripMenuItem.Image"), System.Drawing.Image)
        Me.NumerazioniDateToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.NumerazioniDateToolStripMenuItem.Name = "NumerazioniDateToolStripMenuItem"
        Me.NumerazioniDateToolStripMenuItem.Size = New System.Drawing.Size(214, 34)
        Me.NumerazioniDateToolStripMenuItem.Text = "Numerazioni/Date"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(211, 6)
        Me.ToolStripSeparator3.Visible = False
        '
        'PrimaNotaToolStripMenuItem
        '
        Me.PrimaNotaToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem4, Me.ToolStripMenuItem20})
        Me.PrimaNotaToolStripMenuItem.Image = CType(resources.GetObject("PrimaNotaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.PrimaNotaToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PrimaNotaToolStripMenuItem.Name = "PrimaNotaToolStripMenuItem"
        Me.PrimaNotaToolStripMenuItem.Size = New System.Drawing.Size(214, 34)
        Me.PrimaNotaToolStripMenuItem.Text = "Prima Nota"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Image = CType(resources.GetObject("ToolStripMenuItem4.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(210, 30)
        Me.ToolStripMenuItem4.Text = "Prima Nota Libera"
        '
        'ToolStripMenuItem20
        '
        Me.ToolStripMenuItem20.Image = CType(resources.GetObject("ToolStripMenuItem20.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem20.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem20.Name = "ToolStripMenuItem20"
        Me.ToolStripMenuItem20.Size = New System.Drawing.Size(210, 30)
        Me.ToolStripMenuItem20.Text = "Partita Doppia"
        '
        'ToolStripSeparator30
        '
        Me.ToolStripSeparator30.Name = "ToolStripSeparator30"
        Me.ToolStripSeparator30.Size = New System.Drawing.Size(211, 6)
        '
        'ProtocolloToolStripMenuItem
        '
        Me.ProtocolloToolStripMenuItem.Image = CType(resources.GetObject("ProtocolloToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ProtocolloToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ProtocolloToolStripMenuItem.Name = "ProtocolloToolStripMenuItem"
        Me.ProtocolloToolStripMenuItem.Size = New System.Drawing.Size(214, 34)
        Me.ProtocolloToolStripMenuItem.Text = "Protocollo"
        '
        'ToolStripSeparator33
        '
        Me.ToolStripSeparator33.Name = "ToolStripSeparator33"
        Me.ToolStripSeparator33.Size = New System.Drawing.Size(211, 6)
        '
        'ContrattiToolStripMenuItem
        '
        Me.ContrattiToolStripMenuItem.Image = CType(resources.GetObject("ContrattiToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ContrattiToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ContrattiToolStripMenuItem.Name = "ContrattiToolStripMenuItem"
        Me.ContrattiToolStripMenuItem.Size = New System.Drawing.Size(214, 34)
        Me.ContrattiToolStripMenuItem.Text = "Contratti"
        '
        'PreventiviToolStripMenuItem
        '
        Me.PreventiviToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem22, Me.ToolStripMenuItem23, Me.ToolStripMenuItem25, Me.ToolStripMenuItem26})
        Me.PreventiviToolStripMenuItem.Enabled = False
        Me.PreventiviToolStripMenuItem.Image = CType(resources.GetObject("PreventiviToolStripMenuItem.Image"), System.Drawing.Image)
        Me.PreventiviToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PreventiviToolStripMenuItem.Name = "PreventiviToolStripMenuItem"
        Me.PreventiviToolStripMenuItem.Size = New System.Drawing.Size(108, 31)
        Me.PreventiviToolStripMenuItem.Text = "&Preventivi"
        '
        'ToolStripMenuItem22
        '
        Me.ToolStripMenuItem22.Image = CType(resources.GetObject("ToolStripMenuItem22.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem22.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem22.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripMenuItem22.Name = "ToolStripMenuItem22"
        Me.ToolStripMenuItem22.Size = New System.Drawing.Size(227, 34)
        Me.ToolStripMenuItem22.Text = "Nuovo preventivo"
        '
        'ToolStripMenuItem23
        '
        Me.ToolStripMenuItem23.Image = CType(resources.GetObject("ToolStripMenuItem23.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem23.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem23.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripMenuItem23.Name = "ToolStripMenuItem23"
        Me.ToolStripMenuItem23.Size = New System.Drawing.Size(227, 34)
        Me.ToolStripMenuItem23.Text = "Revisione Preventivo"
        '
        'ToolStripMenuItem25
        '
        Me.ToolStripMenuItem25.Image = CType(resources.GetObject("ToolStripMenuItem25.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem25.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem25.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripMenuItem25.Name = "ToolStripMenuItem25"
        Me.ToolStripMenuItem25.Size = New System.Drawing.Size(227, 34)
        Me.ToolStripMenuItem25.Text = "Cancella Preventivo"
        '
        'ToolStripMenuItem26
        '
        Me.ToolStripMenuItem26.Image = CType(resources.GetObject("ToolStripMenuItem26.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem26.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem26.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripMenuItem26.Name = "ToolStripMenuItem26"
        Me.ToolStripMenuItem26.Size = New System.Drawing.Size(227, 34)
        Me.ToolStripMenuItem26.Text = "Lista Preventivi"
        '
        'DatiInterniToolStripMenuItem
        '
        Me.DatiInterniToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpsioniDiStampaToolStripMenuItem, Me.ToolStripSeparator19, Me.DatiInterniToolStripMenuItem1, Me.ToolStripSeparator6, Me.ToolStripMenuItem24, Me.ToolStripSeparator38, Me.StrumentiToolStripMenuItem, Me.ToolStripSeparator28, Me.DatabaseToolStripMenuItem, Me.ToolStripSeparator9, Me.ServerClientToolStripMenuItem, Me.ServerRemotoToolStripMenuItem, Me.ToolStripSeparator12, Me.AssistenzaRemotaToolStripMenuItem, Me.ToolStripSeparator20, Me.SfondoToolStripMenuItem, Me.ToolStripSeparator22, Me.AggiornamentoSoftwareToolStripMenuItem})
        Me.DatiInterniToolStripMenuItem.Enabled = False
        Me.DatiInterniToolStripMenuItem.Image = CType(resources.GetObject("DatiInterniToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DatiInterniToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.DatiInterniToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.DatiInterniToolStripMenuItem.Name = "DatiInterniToolStripMenuItem"
        Me.DatiInterniToolStripMenuItem.Size = New System.Drawing.Size(96, 31)
        Me.DatiInterniToolStripMenuItem.Text = "&Opzioni"
        '
        'OpsioniDiStampaToolStripMenuItem
        '
        Me.OpsioniDiStampaToolStripMenuItem.Image = CType(resources.GetObject("OpsioniDiStampaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.OpsioniDiStampaToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.OpsioniDiStampaToolStripMenuItem.Name = "OpsioniDiStampaToolStripMenuItem"
        Me.OpsioniDiStampaToolStripMenuItem.Size = New System.Drawing.Size(254, 32)
        Me.OpsioniDiStampaToolStripMenuItem.Text = "Opzioni di Stampa"
        '
        'ToolStripSeparator19
        '
        Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
        Me.ToolStripSeparator19.Size = New System.Drawing.Size(251, 6)
        '
        'DatiInterniToolStripMenuItem1
        '
        Me.DatiInterniToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpzioniTipologieToolStripMenuItem, Me.ToolStripSeparator2, Me.DatiEmailToolStripMenuItem, Me.ToolStripSeparator8, Me.DatiFatttureDDTToolStripMenuItem, Me.ToolStripSeparator36, Me.ToolStripMenuItem5})
        Me.DatiInterniToolStripMenuItem1.Image = CType(resources.GetObject("DatiInterniToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.DatiInterniToolStripMenuItem1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.DatiInterniToolStripMenuItem1.ImageTransparentColor = System.Drawing.Color.White
        Me.DatiInterniToolStripMenuItem1.Name = "DatiInterniToolStripMenuItem1"
        Me.DatiInterniToolStripMenuItem1.Size = New System.Drawing.Size(254, 32)
        Me.DatiInterniToolStripMenuItem1.Text = "Dati Interni"
        '
        'OpzioniTipologieToolStripMenuItem
        '
        Me.OpzioniTipologieToolStripMenuItem.Image = CType(resources.GetObject("OpzioniTipologieToolStripMenuItem.Image"), System.Drawing.Image)
        Me.OpzioniTipologieToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.OpzioniTipologieToolStripMenuItem.Name = "OpzioniTipologieToolStripMenuItem"
        Me.OpzioniTipologieToolStripMenuItem.Size = New System.Drawing.Size(209, 32)
        Me.OpzioniTipologieToolStripMenuItem.Text = "Opzioni Tipologie"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(206, 6)
        '
        'DatiEmailToolStripMenuItem
        '
        Me.DatiEmailToolStripMenuItem.Image = CType(resources.GetObject("DatiEmailToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DatiEmailToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.DatiEmailToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.DatiEmailToolStripMenuItem.Name = "DatiEmailToolStripMenuItem"
        Me.DatiEmailToolStripMenuItem.Size = New System.Drawing.Size(209, 32)
        Me.DatiEmailToolStripMenuItem.Text = "Dati e-mail"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(206, 6)
        '
        'DatiFatttureDDTToolStripMenuItem
        '
        Me.DatiFatttureDDTToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MisureToolStripMenuItem1, Me.TipoPagamentoToolStripMenuItem, Me.ArtIvaToolStripMenuItem, Me.AliquoteIvaToolStripMenuItem})
        Me.DatiFatttureDDTToolStripMenuItem.Image = CType(resources.GetObject("DatiFatttureDDTToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DatiFatttureDDTToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.DatiFatttureDDTToolStripMenuItem.Name = "DatiFatttureDDTToolStripMenuItem"
        Me.DatiFatttureDDTToolStripMenuItem.Size = New System.Drawing.Size(209, 32)
        Me.DatiFatttureDDTToolStripMenuItem.Text = "Dati Fatture/DDT"
        '
        'MisureToolStripMenuItem1
        '
        Me.MisureToolStripMenuItem1.Image = CType(resources.GetObject("MisureToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.MisureToolStripMenuItem1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MisureToolStripMenuItem1.ImageTransparentColor = System.Drawing.Color.White
        Me.MisureToolStripMenuItem1.Name = "MisureToolStripMenuItem1"
        Me.MisureToolStripMenuItem1.Size = New System.Drawing.Size(204, 32)
        Me.MisureToolStripMenuItem1.Text = "Misure"
        '
        'TipoPagamentoToolStripMenuItem
        '
        Me.TipoPagamentoToolStripMenuItem.Image = CType(resources.GetObject("TipoPagamentoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.TipoPagamentoToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TipoPagamentoToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.TipoPagamentoToolStripMenuItem.Name = "TipoPagamentoToolStripMenuItem"
        Me.TipoPagamentoToolStripMenuItem.Size = New System.Drawing.Size(204, 32)
        Me.TipoPagamentoToolStripMenuItem.Text = "Tipo Pagamento"
        '
        'ArtIvaToolStripMenuItem
        '
        Me.ArtIvaToolStripMenuItem.Image = CType(resources.GetObject("ArtIvaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ArtIvaToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ArtIvaToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.ArtIvaToolStripMenuItem.Name = "ArtIvaToolStripMenuItem"
        Me.ArtIvaToolStripMenuItem.Size = New System.Drawing.Size(204, 32)
        Me.ArtIvaToolStripMenuItem.Text = "Art Iva"
        '
        'AliquoteIvaToolStripMenuItem
        '
        Me.AliquoteIvaToolStripMenuItem.Image = CType(resources.GetObject("AliquoteIvaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AliquoteIvaToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.AliquoteIvaToolStripMenuItem.Name = "AliquoteIvaToolStripMenuItem"
        Me.AliquoteIvaToolStripMenuItem.Size = New System.Drawing.Size(204, 32)
        Me.AliquoteIvaToolStripMenuItem.Text = "Aliquote Iva"
        '
        'ToolStripSeparator36
        '
        Me.ToolStripSeparator36.Name = "ToolStripSeparator36"
        Me.ToolStripSeparator36.Size = New System.Drawing.Size(206, 6)
        Me.ToolStripSeparator36.Visible = False
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Image = CType(resources.GetObject("ToolStripMenuItem5.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem5.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(209, 32)
        Me.ToolStripMenuItem5.Text = "Dati Merce"
        Me.ToolStripMenuItem5.Visible = False
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(251, 6)
        '
        'ToolStripMenuItem24
        '
        Me.ToolStripMenuItem24.Image = CType(resources.GetObject("ToolStripMenuItem24.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem24.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem24.Name = "ToolStripMenuItem24"
        Me.ToolStripMenuItem24.ShowShortcutKeys = False
        Me.ToolStripMenuItem24.Size = New System.Drawing.Size(254, 32)
        Me.ToolStripMenuItem24.Text = "Opzioni di Sistema"
        '
        'ToolStripSeparator38
        '
        Me.ToolStripSeparator38.Name = "ToolStripSeparator38"
        Me.ToolStripSeparator38.Size = New System.Drawing.Size(251, 6)
        '
        'StrumentiToolStripMenuItem
        '
        Me.StrumentiToolStripMenuItem.Image = CType(resources.GetObject("StrumentiToolStripMenuItem.Image"), System.Drawing.Image)
        Me.StrumentiToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.StrumentiToolStripMenuItem.Name = "StrumentiToolStripMenuItem"
        Me.StrumentiToolStripMenuItem.Size = New System.Drawing.Size(254, 32)
        Me.StrumentiToolStripMenuItem.Text = "Strumenti di Sistema"
        '
        'ToolStripSeparator28
        '
        Me.ToolStripSeparator28.Name = "ToolStripSeparator28"
        Me.ToolStripSeparator28.Size = New System.Drawing.Size(251, 6)
        '
        'DatabaseToolStripMenuItem
        '
        Me.DatabaseToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EsportaToolStripMenuItem, Me.ImportaToolStripMenuItem})
        Me.DatabaseToolStripMenuItem.Image = CType(resources.GetObject("DatabaseToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DatabaseToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.DatabaseToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.DatabaseToolStripMenuItem.Name = "DatabaseToolStripMenuItem"
        Me.DatabaseToolStripMenuItem.Size = New System.Drawing.Size(254, 32)
        Me.DatabaseToolStripMenuItem.Text = "Database"
        '
        'EsportaToolStripMenuItem
        '
        Me.EsportaToolStripMenuItem.Image = CType(resources.GetObject("EsportaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.EsportaToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.EsportaToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.EsportaToolStripMenuItem.Name = "EsportaToolStripMenuItem"
        Me.EsportaToolStripMenuItem.Size = New System.Drawing.Size(140, 32)
        Me.EsportaToolStripMenuItem.Text = "Esporta"
        '
        'ImportaToolStripMenuItem
        '
        Me.ImportaToolStripMenuItem.Image = CType(resources.GetObject("ImportaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ImportaToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ImportaToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.ImportaToolStripMenuItem.Name = "ImportaToolStripMenuItem"
        Me.ImportaToolStripMenuItem.Size = New System.Drawing.Size(140, 32)
        Me.ImportaToolStripMenuItem.Text = "Importa"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(251, 6)
        '
        'ServerClientToolStripMenuItem
        '
        Me.ServerClientToolStripMenuItem.Image = CType(resources.GetObject("ServerClientToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ServerClientToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ServerClientToolStripMenuItem.Name = "ServerClientToolStripMenuItem"
        Me.ServerClientToolStripMenuItem.Size = New System.Drawing.Size(254, 32)
        Me.ServerClientToolStripMenuItem.Text = "Server / Client (LAN)"
        '
        'ServerRemotoToolStripMenuItem
        '
        Me.ServerRemotoToolStripMenuItem.Image = CType(resources.GetObject("ServerRemotoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ServerRemotoToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ServerRemotoToolStripMenuItem.Name = "ServerRemotoToolStripMenuItem"
        Me.ServerRemotoToolStripMenuItem.Size = New System.Drawing.Size(254, 32)
        Me.ServerRemotoToolStripMenuItem.Text = "Server Remoto (Internet)"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(251, 6)
        '
        'AssistenzaRemotaToolStripMenuItem
        '
        Me.AssistenzaRemotaToolStripMenuItem.Image = CType(resources.GetObject("AssistenzaRemotaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AssistenzaRemotaToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.AssistenzaRemotaToolStripMenuItem.Name = "AssistenzaRemotaToolStripMenuItem"
        Me.AssistenzaRemotaToolStripMenuItem.Size = New System.Drawing.Size(254, 32)
        Me.AssistenzaRemotaToolStripMenuItem.Text = "Assistenza Remota"
        '
        'ToolStripSeparator20
        '
        Me.ToolStripSeparator20.Name = "ToolStripSeparator20"
        Me.ToolStripSeparator20.Size = New System.Drawing.Size(251, 6)
        '
        'SfondoToolStripMenuItem
        '
        Me.SfondoToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PredefinitoToolStripMenuItem, Me.PersonalizzaToolStripMenuItem})
        Me.SfondoToolStripMenuItem.Image = CType(resources.GetObject("SfondoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SfondoToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SfondoToolStripMenuItem.Name = "SfondoToolStripMenuItem"
        Me.SfondoToolStripMenuItem.Size = New System.Drawing.Size(254, 32)
        Me.SfondoToolStripMenuItem.Text = "Sfondo"
        '
        'PredefinitoToolStripMenuItem
        '
        Me.PredefinitoToolStripMenuItem.Image = CType(resources.GetObject("PredefinitoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.PredefinitoToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PredefinitoToolStripMenuItem.Name = "PredefinitoToolStripMenuItem"
        Me.PredefinitoToolStripMenuItem.Size = New System.Drawing.Size(197, 32)
        Me.PredefinitoToolStripMenuItem.Text = "Predefinito"
        '
        'PersonalizzaToolStripMenuItem
        '
        Me.PersonalizzaToolStripMenuItem.Image = CType(resources.GetObject("PersonalizzaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.PersonalizzaToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PersonalizzaToolStripMenuItem.Name = "PersonalizzaToolStripMenuItem"
        Me.PersonalizzaToolStripMenuItem.Size = New System.Drawing.Size(197, 32)
        Me.PersonalizzaToolStripMenuItem.Text = "Personalizzato..."
        '
        'ToolStripSeparator22
        '
        Me.ToolStripSeparator22.Name = "ToolStripSeparator22"
        Me.ToolStripSeparator22.Size = New System.Drawing.Size(251, 6)
        '
        'AggiornamentoSoftwareToolStripMenuItem
        '
        Me.AggiornamentoSoftwareToolStripMenuItem.Image = CType(resources.GetObject("AggiornamentoSoftwareToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AggiornamentoSoftwareToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.AggiornamentoSoftwareToolStripMenuItem.Name = "AggiornamentoSoftwareToolStripMenuItem"
        Me.AggiornamentoSoftwareToolStripMenuItem.Size = New System.Drawing.Size(254, 32)
        Me.AggiornamentoSoftwareToolStripMenuItem.Text = "Aggiorna Software"
        '
        'ToolStripMenuItem46
        '
        Me.ToolStripMenuItem46.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem47, Me.ToolStripMenuItem48, Me.ToolStripMenuItem49, Me.ToolStripMenuItem50, Me.ElencoUtentiToolStripMenuItem, Me.ToolStripMenuItem51, Me.ToolStripMenuItem52, Me.ToolStripMenuItem53, Me.VisualOperazioniToolStripMenuItem})
        Me.ToolStripMenuItem46.Enabled = False
        Me.ToolStripMenuItem46.Image = CType(resources.GetObject("ToolStripMenuItem46.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem46.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem46.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripMenuItem46.Name = "ToolStripMenuItem46"
        Me.ToolStripMenuItem46.Size = New System.Drawing.Size(96, 31)
        Me.ToolStripMenuItem46.Text = "&Accesso"
        '
        'ToolStripMenuItem47
        '
        Me.ToolStripMenuItem47.Image = CType(resources.GetObject("ToolStripMenuItem47.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem47.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem47.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripMenuItem47.Name = "ToolStripMenuItem47"
        Me.ToolStripMenuItem47.Size = New System.Drawing.Size(238, 32)
        Me.ToolStripMenuItem47.Text = "Accedi"
        '
        'ToolStripMenuItem48
        '
        Me.ToolStripMenuItem48.Image = CType(resources.GetObject("ToolStripMenuItem48.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem48.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem48.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripMenuItem48.Name = "ToolStripMenuItem48"
        Me.ToolStripMenuItem48.Size = New System.Drawing.Size(238, 32)
        Me.ToolStripMenuItem48.Text = "Disconnetti"
        '
        'ToolStripMenuItem49
        '
        Me.ToolStripMenuItem49.Image = CType(resources.GetObject("ToolStripMenuItem49.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem49.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem49.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripMenuItem49.Name = "ToolStripMenuItem49"
        Me.ToolStripMenuItem49.Size = New System.Drawing.Size(238, 32)
        Me.ToolStripMenuItem49.Text = "Nuovo Account"
        Me.ToolStripMenuItem49.Visible = False
        '
        'ToolStripMenuItem50
        '
        Me.ToolStripMenuItem50.Image = CType(resources.GetObject("ToolStripMenuItem50.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem50.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem50.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripMenuItem50.Name = "ToolStripMenuItem50"
        Me.ToolStripMenuItem50.Size = New System.Drawing.Size(238, 32)
        Me.ToolStripMenuItem50.Text = "Modifica Dati Account"
        Me.ToolStripMenuItem50.Visible = False
        '
        'ElencoUtentiToolStripMenuItem
        '
        Me.ElencoUtentiToolStripMenuItem.Image = CType(resources.GetObject("ElencoUtentiToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ElencoUtentiToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ElencoUtentiToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.ElencoUtentiToolStripMenuItem.Name = "ElencoUtentiToolStripMenuItem"
        Me.ElencoUtentiToolStripMenuItem.Size = New System.Drawing.Size(238, 32)
        Me.ElencoUtentiToolStripMenuItem.Text = "Elenco Account"
        Me.ElencoUtentiToolStripMenuItem.Visible = False
        '
        'ToolStripMenuItem51
        '
        Me.ToolStripMenuItem51.Image = CType(resources.GetObject("ToolStripMenuItem51.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem51.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem51.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripMenuItem51.Name = "ToolStripMenuItem51"
        Me.ToolStripMenuItem51.Size = New System.Drawing.Size(238, 32)
        Me.ToolStripMenuItem51.Text = "Disattiva Account"
        Me.ToolStripMenuItem51.Visible = False
        '
        'ToolStripMenuItem52
        '
        Me.ToolStripMenuItem52.Image = CType(resources.GetObject("ToolStripMenuItem52.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem52.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem52.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripMenuItem52.Name = "ToolStripMenuItem52"
        Me.ToolStripMenuItem52.Size = New System.Drawing.Size(238, 32)
    End Sub
#End Region
#End Region

End Class
