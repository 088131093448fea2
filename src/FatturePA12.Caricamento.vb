' Prepares the FatturePA12 form for use. On Load it makes sure the local FTPADB.mdb file exists,
' fetching it and adding a table when it is missing, and it creates the ArchivioFtPA12 folder tree
' under Principale.PercorsoDati. On Shown it fills the combo boxes with fixed code lists and calls
' the routines that load grids, company data, customers and PEC settings. The database helpers
' share objConnection: each opens it only if it is closed and closes it at the end, so a normal
' run leaves it closed. PEC settings are stored as TORVALIOOpzioni rows keyed by Descrizione, read
' at Shown and rewritten by the save routines.
Imports System.Data.OleDb
Imports System.IO
Imports Microsoft.Office.Interop

Partial Public Class FatturePA12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Controls declared WithEvents so that Handles clauses elsewhere in the partial class can bind
    ''' to their events.
    ''' </summary>
    Friend WithEvents RadioButton13 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton14 As System.Windows.Forms.RadioButton
    Friend WithEvents Label262 As System.Windows.Forms.Label
    Friend WithEvents TextBox222 As System.Windows.Forms.TextBox
    Friend WithEvents Label264 As System.Windows.Forms.Label
    Friend WithEvents TextBox223 As System.Windows.Forms.TextBox
    Friend WithEvents Label265 As System.Windows.Forms.Label
    Friend WithEvents ComboBox34 As System.Windows.Forms.ComboBox
    Friend WithEvents Label266 As System.Windows.Forms.Label
    Friend WithEvents CheckBox30 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox29 As System.Windows.Forms.CheckBox
    Friend WithEvents Panel65 As System.Windows.Forms.Panel
    Friend WithEvents TextBox210 As System.Windows.Forms.TextBox
    Friend WithEvents Label251 As System.Windows.Forms.Label
    Friend WithEvents TextBox211 As System.Windows.Forms.TextBox
    Friend WithEvents Label252 As System.Windows.Forms.Label
    Friend WithEvents TextBox212 As System.Windows.Forms.TextBox
    Friend WithEvents Label253 As System.Windows.Forms.Label
    Friend WithEvents TextBox213 As System.Windows.Forms.TextBox
    Friend WithEvents Label254 As System.Windows.Forms.Label
    Friend WithEvents TextBox214 As System.Windows.Forms.TextBox
    Friend WithEvents Label255 As System.Windows.Forms.Label
    Friend WithEvents TextBox215 As System.Windows.Forms.TextBox
    Friend WithEvents Label256 As System.Windows.Forms.Label
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents Button28 As System.Windows.Forms.Button

    ''' <summary>
    ''' Returns the number of rows in Anagrafica by reading the single Count(*) value. It closes
    ''' objConnection afterwards even if the caller had opened it, so a caller that needs the
    ''' connection must reopen it after this call.
    ''' </summary>
    Function NumeroClienti()
        Dim da As OleDbDataAdapter
        Dim cmd As OleDbCommand
        Dim myreader As OleDbDataReader
        Dim numcliente As Integer = 0
        ' State 0 is ConnectionState.Closed, so the connection is opened only when needed; an
        ' already open connection is reused.
        If objConnection.State = 0 Then objConnection.Open()
        Dim Sql As Object
        Sql = "SELECT Count(*) FROM Anagrafica"
        cmd = New OleDbCommand(Sql, objConnection)
        myreader = cmd.ExecuteReader
        ' Count(*) always yields exactly one row, so a single Read is enough and column 0 holds
        ' the total (0 for an empty table).
        myreader.Read()
        numcliente = myreader(0)
        myreader.Close()
        ' State 1 is ConnectionState.Open; the connection is closed here whoever opened it.
        If objConnection.State = 1 Then objConnection.Close()
        Return numcliente
    End Function

    ''' <summary>
    ''' Resets DatiGeneraliNum before any data is loaded. Shown calls this ahead of
    ''' CaricaDatiIntestazioneDatiSocietari so the counter starts from zero.
    ''' </summary>
    Private Sub InizializzaDati()
        DatiGeneraliNum = 0
    End Sub

    ''' <summary>
    ''' Upper-cases a key code only for ASCII lowercase letters 97 to 122 by subtracting 32, the
    ''' distance between the two alphabets. Example: 'm' is 109, 109 - 32 = 77, which is 'M'. Any
    ''' other code, such as digits or accented letters, is returned unchanged.
    ''' </summary>
    Function Maius(KeyAscii As Integer)
        ' IIf evaluates both branches before choosing, which is harmless here because both are
        ' simple arithmetic.
        Maius = IIf(KeyAscii > 96 And KeyAscii < 123, KeyAscii - 32, KeyAscii)
    End Function

    ''' <summary>
    ''' Runs before the form is shown. It must leave the FTPA database file and the archive folders
    ''' in place, because later routines read the database and write into those folders.
    ''' </summary>
    Private Sub FatturePA12_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The file is fetched only when it is absent, so an existing copy is never overwritten.
        If IO.File.Exists(Application.StartupPath & "\FTPADB.mdb") = False Then
            Try
                Dim strsito As String = "http://download.example/public/Software/FTPADB.mdb.zip"
                ' The download is saved straight under the startup path with the exact name the
                ' existence check looks for, so the next Load finds it and skips this block.
                TCP00.DownloadFile(strsito, Application.StartupPath & "\FTPADB.mdb")
                If objConnectionFTPA.State = 0 Then objConnectionFTPA.Open()
                Dim Sql As Object
                Dim cmd As OleDbCommand
                Dim da As OleDbDataAdapter
                ' Adds a table to the new database through objConnectionFTPA. It runs only right
                ' after a download, because on later runs the file already exists and this block
                ' is skipped, so the CREATE is not repeated on an existing table.
                Sql = "create table FattureElettronichePA12CorpoSalvaDatiGeneraliCP (ID counter primary key, IDFattura int, IDFatt int, Tipo text(255), Importo text(255), Aliquota text(255), Imponibile text(255), AliquotaIVA text(255), Ritenuta text(255), Natura text(255), RifAmministrazione text(255))"
                cmd = New OleDbCommand(Sql, objConnectionFTPA)
                ' ExecuteScalar is used only to run the DDL statement; nothing useful comes back
                ' for a CREATE TABLE.
                da = cmd.ExecuteScalar()
                If objConnectionFTPA.State = 1 Then objConnectionFTPA.Close()
            Catch ex As Exception
                ' Any failure in the download or the table creation lands here. The FTPA
                ' connection is closed first so that it is not left open.
                If objConnectionFTPA.State = 1 Then objConnectionFTPA.Close()
                ' The message builds its support contact from Principale.TextBox3 and TextBox2, so
                ' those fields on the main form must already be filled.
                MsgBox("Il File necessario per le FtPA non è installato ed, al momento, non è possibile scaricarlo dalla rete!" & vbNewLine & "Controllare la connesisone ad internet e riprovare." & vbNewLine & "Se il problema persiste contattare il fornitore del software al numero: " & Principale.TextBox3.Text & " oppure " & Principale.TextBox2.Text, MsgBoxStyle.Critical)
                ' Asks the form to close when the required file cannot be obtained.
                Me.Close()
            End Try
        End If
        ' Each folder is checked and created on its own. CreateDirectory would also create missing
        ' parents, but checking each one keeps every subfolder present even when the parent
        ' already existed.
        If Directory.Exists(Principale.PercorsoDati & "\ArchivioFtPA12") = False Then
            Directory.CreateDirectory(Principale.PercorsoDati & "\ArchivioFtPA12")
        End If

        ' Subfolders File, PdA and iPDAPA12 sit under ArchivioFtPA12. AggiornaListaPdA and
        ' AggiornaListaiPDAPA12, called at Shown, run after Load has created them.
        If Directory.Exists(Principale.PercorsoDati & "\ArchivioFtPA12\File") = False Then
            Directory.CreateDirectory(Principale.PercorsoDati & "\ArchivioFtPA12\File")
        End If
        If Directory.Exists(Principale.PercorsoDati & "\ArchivioFtPA12\PdA") = False Then
            Directory.CreateDirectory(Principale.PercorsoDati & "\ArchivioFtPA12\PdA")
        End If
        If Directory.Exists(Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12") = False Then
            Directory.CreateDirectory(Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12")
        End If
    End Sub


    ''' <summary>
    ''' Runs once the form is visible and fills every list before loading saved data. The fixed
    ''' combo items must be present before the data loaders run, so that stored values can match
    ''' existing entries.
    ''' </summary>
    Private Sub FatturePA12_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        RiempiGrigliaDocumenti()
        RiempiComboIDPaese()
        'Corpo
        ComboBox4.Items.Add("SU")
        ComboBox4.Items.Add("SM")
        ComboBox5.Items.Add("LS")
        ComboBox5.Items.Add("LN")
        ComboBox10.Items.Add("CC")
        ComboBox10.Items.Add("TZ")
        ComboBox11.Items.Add("TD01")
        ComboBox11.Items.Add("TD02")
        ComboBox11.Items.Add("TD03")
        ComboBox11.Items.Add("TD04")
        ComboBox11.Items.Add("TD05")
        ComboBox11.Items.Add("TD06")
        RiempiComboDivisa()
        ComboBox13.Items.Add("RT01")
        ComboBox13.Items.Add("RT02")
        Riempicombobox14()
        ComboBox15.Items.Add("NO")
        ComboBox15.Items.Add("SI")
        ' SelectionStart is the caret position in the combo text. With no text typed it is 0,
        ' which selects the first item, NO.
        ComboBox15.SelectedIndex = ComboBox15.SelectionStart
        RiempiCombobox16()
        ComboBox18.Items.Add("SC")
        ComboBox18.Items.Add("MG")
        ' The empty first item lets the user leave this field blank, and selecting index 0 the
        ' same way as above makes blank the default.
        ComboBox19.Items.Add("")
        ComboBox19.Items.Add("SC")
        ComboBox19.Items.Add("PR")
        ComboBox19.Items.Add("AB")
        ComboBox19.Items.Add("AC")
        ComboBox19.SelectedIndex = ComboBox19.SelectionStart
        ComboBox20.Items.Add("EAN")
        ComboBox20.Items.Add("SSC")
        ComboBox20.Items.Add("TARIC")
        ComboBox20.Items.Add("CPV")
        ComboBox20.Items.Add("Codice Art Fornitore")
        ComboBox20.Items.Add("Codice Art Cliente")
        ComboBox21.Items.Add("SC")
        ComboBox21.Items.Add("MG")
        ' Blank is offered first and preselected, so SI must be chosen on purpose.
        ComboBox22.Items.Add("")
        ComboBox22.Items.Add("SI")
        ComboBox22.SelectedIndex = ComboBox22.SelectionStart
        ComboBox23.Items.Add("Inserire la tipologia del dato")
        ComboBox29.Items.Add("I")
        ComboBox29.Items.Add("D")
        ComboBox29.Items.Add("S")
        ' Preselects S by value rather than by index, so the default stays S even if the order of
        ' I, D and S changes.
        ComboBox29.SelectedItem = "S"
        ComboBox30.Items.Add("TP01")
        ComboBox30.Items.Add("TP02")
        ComboBox30.Items.Add("TP03")
        RiempiCombobox31()
        RiempiCombobox61()
        RiempiComboboxNatura()
        ComboBox32.Items.Add("")
        ComboBox32.Items.Add("ZIP")
        ComboBox32.Items.Add("RAR")
        ComboBox33.Items.Add("")
        ComboBox33.Items.Add("TXT")
        ComboBox33.Items.Add("XML")
        ComboBox33.Items.Add("PDF")
        ComboBox33.Items.Add("JPEG")
        ComboBox33.Items.Add("TIFF")
        ComboBox33.Items.Add("DOC")
        ' The numbering combo is filled here and again after riempicomboclienti below.
        riempicombonumerazione()
        ' Caricamento dati
        InizializzaDati()
        CaricaDatiIntestazioneDatiSocietari()
        riempicomboclienti()

        TipTip()

        riempicombonumerazione()
        filtroanno()
        ' Credentials and settings come from separate TORVALIOOpzioni rows. Each call opens and
        ' closes objConnection on its own.
        RiempiCredenzialiPEC()
        RiempiImpostazioniPEC()
        AggiornaListaPdA()
        ' Copies the serial shown on the main form, so Principale must already be loaded when this
        ' form is shown.
        TextBox370.Text = Principale.SERIALC.Text
        AggiornaListaiPDAPA12()
    End Sub

    ''' <summary>
    ''' Fills TextBox347, 348 and 349 from the ImpostazioniPEC row. It first counts matching rows so
    ''' that the text boxes are left untouched when nothing has been saved yet.
    ''' </summary>
    Private Sub RiempiImpostazioniPEC()
        If objConnection.State = 0 Then objConnection.Open()
        Dim da As OleDbDataAdapter
        Dim cmd As OleDbCommand
        Dim myreader As OleDbDataReader
        Dim d As Integer
        Dim Sql As Object
        Sql = "SELECT count(*) FROM TORVALIOOpzioni WHERE Descrizione='ImpostazioniPEC'"
        cmd = New OleDbCommand(Sql, objConnection)
        myreader = cmd.ExecuteReader
        myreader.Read()
        ' A count of 0 means the settings were never saved, and the text boxes keep whatever they
        ' already hold.
        d = myreader(0)
        myreader.Close()
        If d > 0 Then
            Sql = "SELECT Stato1,Stato2,Stato3 FROM TORVALIOOpzioni WHERE Descrizione='ImpostazioniPEC'"
            Dim cmd2 As OleDbCommand = New OleDbCommand(Sql, objConnection)
            Dim myreader2 As OleDbDataReader = cmd2.ExecuteReader
            ' Only the first matching row is read. SaveImpostazioniPEC deletes before inserting,
            ' so the routines here keep at most one such row.
            myreader2.Read()
            ' Stato1, Stato2 and Stato3 map in order to TextBox347, 348 and 349, the same mapping
            ' SaveImpostazioniPEC writes back. ToString turns a DBNull field into an empty string.
            TextBox347.Text = myreader2(0).ToString
            TextBox348.Text = myreader2(1).ToString
            TextBox349.Text = myreader2(2).ToString
            myreader2.Close()
        End If
        If objConnection.State = 1 Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Same pattern as RiempiImpostazioniPEC, for the CredenzialiPEC row. Stato1 to Stato3 go to
    ''' TextBox342, 343 and 341, in that non-sequential order.
    ''' </summary>
    Private Sub RiempiCredenzialiPEC()
        If objConnection.State = 0 Then objConnection.Open()
        Dim da As OleDbDataAdapter
        Dim cmd As OleDbCommand
        Dim myreader As OleDbDataReader
        Dim d As Integer
        Dim Sql As Object
        Sql = "SELECT count(*) FROM TORVALIOOpzioni WHERE Descrizione='CredenzialiPEC'"
        cmd = New OleDbCommand(Sql, objConnection)
        myreader = cmd.ExecuteReader
        myreader.Read()
        ' A result of 0 skips the second query, so the credential boxes stay as they were.
        d = myreader(0)
        myreader.Close()
        If d > 0 Then
            Sql = "SELECT Stato1,Stato2,Stato3 FROM TORVALIOOpzioni WHERE Descrizione='CredenzialiPEC'"
            Dim cmd2 As OleDbCommand = New OleDbCommand(Sql, objConnection)
            Dim myreader2 As OleDbDataReader = cmd2.ExecuteReader
            myreader2.Read()
            TextBox342.Text = myreader2(0).ToString
            TextBox343.Text = myreader2(1).ToString
            TextBox341.Text = myreader2(2).ToString
            myreader2.Close()
        End If
        If objConnection.State = 1 Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Replaces the CredenzialiPEC row: it deletes any existing row with that Descrizione, then
    ''' inserts one built from the three text boxes. This keeps the single row that
    ''' RiempiCredenzialiPEC reads.
    ''' </summary>
    Private Sub SaveCredenzialiPEC()
        If objConnection.State = 0 Then objConnection.Open()
        Dim da As OleDbDataAdapter
        Dim cmd As OleDbCommand
        Dim Sql As Object
        ' Deleting first prevents duplicate rows piling up when the user saves more than once.
        Sql = "DELETE * FROM TORVALIOOpzioni WHERE Descrizione='CredenzialiPEC'"
        cmd = New OleDbCommand(Sql, objConnection)
        da = cmd.ExecuteScalar
        Dim cmd2 As OleDbCommand
        Dim da2 As OleDbDataAdapter
        ' OleDb binds ? placeholders by position, not by name, so the AddWithValue calls below
        ' must stay in Stato1, Stato2, Stato3 order.
        Sql = "INSERT INTO TORVALIOOpzioni (Descrizione,Stato1,Stato2,Stato3) VALUES ('CredenzialiPEC',?,?,?)"
        cmd2 = New OleDbCommand(Sql, objConnection)
        ' The order TextBox342, 343, 341 mirrors what RiempiCredenzialiPEC reads back. Changing
        ' one side without the other would swap the fields.
        cmd2.Parameters.AddWithValue("@Stato1", TextBox342.Text)
        cmd2.Parameters.AddWithValue("@Stato2", TextBox343.Text)
        cmd2.Parameters.AddWithValue("@Stato3", TextBox341.Text)
        da2 = cmd2.ExecuteScalar()
        ' The delete and insert run as two separate statements with no transaction around them.
        If objConnection.State = 1 Then objConnection.Close()
        MsgBox("Credenziali PEC Salvate.", MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Delete-then-insert for the ImpostazioniPEC row, using TextBox347 to 349 in the same order
    ''' that RiempiImpostazioniPEC reads them.
    ''' </summary>
    Private Sub SaveImpostazioniPEC()
        If objConnection.State = 0 Then objConnection.Open()
        Dim da As OleDbDataAdapter
        Dim cmd As OleDbCommand
        Dim Sql As Object
        Sql = "DELETE * FROM TORVALIOOpzioni WHERE Descrizione='ImpostazioniPEC'"
        cmd = New OleDbCommand(Sql, objConnection)
        da = cmd.ExecuteScalar
        Dim cmd2 As OleDbCommand
        Dim da2 As OleDbDataAdapter
        ' Values are passed as positional parameters, so user text is not concatenated into the
        ' SQL.
        Sql = "INSERT INTO TORVALIOOpzioni (Descrizione,Stato1,Stato2,Stato3) VALUES ('ImpostazioniPEC',?,?,?)"
        cmd2 = New OleDbCommand(Sql, objConnection)
        cmd2.Parameters.AddWithValue("@Stato1", TextBox347.Text)
        cmd2.Parameters.AddWithValue("@Stato2", TextBox348.Text)
        cmd2.Parameters.AddWithValue("@Stato3", TextBox349.Text)
        da2 = cmd2.ExecuteScalar()
        If objConnection.State = 1 Then objConnection.Close()
        MsgBox("Credenziali PEC Salvate.", MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Sets shared ToolTip timings and attaches help text to the invoice fields. Called once from
    ''' Shown, after the controls exist.
    ''' </summary>
    Private Sub TipTip()
        ' Delays are in milliseconds: a tip stays for 5 seconds, appears after 1 second of
        ' hovering, and reappears after half a second when the pointer moves to another control.
        toolTip1.AutoPopDelay = 5000
        toolTip1.InitialDelay = 1000
        toolTip1.ReshowDelay = 500
        ' ShowAlways shows tips even when the form is not the active window.
        toolTip1.ShowAlways = True
        toolTip1.SetToolTip(TextBox3, "Inserire qui il Codice Fiscale del Trasmittente.")
        toolTip1.SetToolTip(TextBox4, "Inserire qui numero progressiovo di invio dei documenti da parte del Trasmittente. (non ripetere valori di invii scartati)")
        toolTip1.SetToolTip(TextBox6, "Inserire qui il codice del destinatario.")
        toolTip1.SetToolTip(TextBox11, "Inserire qui la partita IVA (se persona giuridica) o il Codice Fiscale (se persona fisica) del Cedente Prestatore.")
        toolTip1.SetToolTip(CheckBox4, "il cedente/prestatore è un soggetto che non risiede in Italia ma che, in Italia," & vbNewLine & "dispone di una stabile organizzazione attraverso la quale svolge la propria attività" & vbNewLine & "(cessioni di beni o prestazioni di servizi oggetto di fatturazione)")
        toolTip1.SetToolTip(CheckBox5, "il cedente/prestatore è una società iscritta nel registro delle imprese e come" & vbNewLine & "tale ha l’obbligo di indicare in tutti i documenti anche i dati relativi all’iscrizione" & vbNewLine & "art. 2250 codice civile)")
        toolTip1.SetToolTip(TextBox43, "Inserire qui la partita IVA (se persona giuridica) o il Codice Fiscale (se persona fisica)" & vbNewLine & "del Rappresentante Fiscale.")
        toolTip1.SetToolTip(TextBox56, "Inserire qui la partita IVA (se persona giuridica) o il Codice Fiscale (se persona fisica)" & vbNewLine & "del Cessionario Committente.")
        toolTip1.SetToolTip(TextBox70, "Inserire qui la partita IVA (se persona giuridica) o il Codice Fiscale (se persona fisica)" & vbNewLine & "del Terzo Intermediario.")
        ' The text spells out the only two codes loaded into ComboBox10, CC and TZ.
        toolTip1.SetToolTip(ComboBox10, "indicare 'CC' se la fattura è stata compilata da parte del cessionario/committente," & vbNewLine & "'TZ' se è stata compilata da un soggetto terzo.")
        toolTip1.SetToolTip(CheckBox2, "Spuntare se il cedente/prestatore è soggetto a ritenuta a titolo di acconto o a titolo definitivo")
        toolTip1.SetToolTip(CheckBox9, "Spuntare se sulla tipologia di documento/operazione è previsto l’assolvimento dell'imposta" & vbNewLine & "di bollo in ottemperanza all’art. 6, c. 2, del DM 17 giugno 2014")
        toolTip1.SetToolTip(CheckBox12, "va indicato 'SI' se il documento è stato emesso secondo le modalità ex articolo 73.")
        toolTip1.SetToolTip(CheckBox10, "Spuntare se il cedente/prestatore è un soggetto tenuto al versamento del contributo" & vbNewLine & "previdenziale alla propria cassa di categoria o all’INPS (o ad entrambi)")
        toolTip1.SetToolTip(CheckBox11, "Spuntare se si vuole dare evidenza del fatto che sull’importo totale del documento" & vbNewLine & "viene applicato dal cedente/prestatore uno sconto o una maggiorazione")
        toolTip1.SetToolTip(CheckBox25, "Spuntare se si vuole dare evidenza del fatto che l’articolo descritto nella riga di dettaglio" & vbNewLine & "rientra tra quelli codificati secondo tipologie di codifica conosciute" & vbNewLine & "(es. CPV, EAN, TARIC …)")
        toolTip1.SetToolTip(CheckBox22, "Spuntare se sul corrispettivo pattuito relativo al bene/servizio della riga di dettaglio," & vbNewLine & "il cedente/prestatore applica maggiorazioni oppure sconti")
        toolTip1.SetToolTip(CheckBox23, "Spuntare se si vuole dare evidenza di informazioni aggiuntive che il destinatario ha richiesto" & vbNewLine & "di inserire nel documento, da riferire ad ogni singola riga di dettaglio" & vbNewLine & "del documento stesso, aventi utilità di carattere gestionale o di altra natura")
        ' Describes the three codes loaded into ComboBox29, I, D and S, of which S is preselected
        ' in Shown.
        toolTip1.SetToolTip(ComboBox29, "indica il regime di esigibilità dell’IVA (D:differita o I:immediata S:split payment).")
        toolTip1.SetToolTip(CheckBox13, "Spuntare se si vuole dare evidenza del fatto che il documento (fattura o simili) è emesso" & vbNewLine & "a fronte di un ordine di acquisto al quale fa riferimento")
        ' The same CUP and CIG help text is repeated for each reference block: order, contract,
        ' agreement, receipt and linked invoice.
        toolTip1.SetToolTip(TextBox97, "il campo deve contenere il Codice Unitario Progetto nel rispetto del formato alfanumerico previsto.")
        toolTip1.SetToolTip(TextBox98, "il campo deve contenere il Codice Identificativo Gara nel rispetto del formato alfanumerico previsto.")
        toolTip1.SetToolTip(CheckBox14, "Spuntare se si vuole dare evidenza del fatto che il documento (fattura o simili) è emesso" & vbNewLine & "a fronte di una fornitura/prestazione regolata da un contratto")
        toolTip1.SetToolTip(TextBox100, "il campo deve contenere il Codice Unitario Progetto nel rispetto del formato alfanumerico previsto.")
        toolTip1.SetToolTip(TextBox99, "il campo deve contenere il Codice Identificativo Gara nel rispetto del formato alfanumerico previsto.")
        toolTip1.SetToolTip(CheckBox15, "Spuntare se si vuole dare evidenza del fatto che il documento (fattura o simili) è emesso" & vbNewLine & "a fronte di una fornitura/prestazione regolata da una convenzione")
        toolTip1.SetToolTip(TextBox106, "il campo deve contenere il Codice Unitario Progetto nel rispetto del formato alfanumerico previsto.")
        toolTip1.SetToolTip(TextBox105, "il campo deve contenere il Codice Identificativo Gara nel rispetto del formato alfanumerico previsto.")
        toolTip1.SetToolTip(CheckBox16, "Spuntare se si vuole dare evidenza del fatto che il documento (fattura o simili) è emesso" & vbNewLine & "a fronte di una fornitura per la quale il destinatario ha previsto una procedura" & vbNewLine & "di ricezione, identificata e registrata sui propri sistemi informativi")
        toolTip1.SetToolTip(TextBox112, "il campo deve contenere il Codice Unitario Progetto nel rispetto del formato alfanumerico previsto.")
        toolTip1.SetToolTip(TextBox111, "il campo deve contenere il Codice Identificativo Gara nel rispetto del formato alfanumerico previsto.")
        toolTip1.SetToolTip(CheckBox17, "Spuntare se si vuole dare evidenza del fatto che il documento (fattura o simili) è collegato" & vbNewLine & "ad una fattura precedentemente emessa (è il caso, ad esempio, delle note di" & vbNewLine & "credito o delle fatture di conguaglio a fronte di precedenti fatture di acconto)")
        toolTip1.SetToolTip(TextBox118, "il campo deve contenere il Codice Unitario Progetto nel rispetto del formato alfanumerico previsto.")
        toolTip1.SetToolTip(TextBox117, "il campo deve contenere il Codice Identificativo Gara nel rispetto del formato alfanumerico previsto.")
        toolTip1.SetToolTip(CheckBox18, "Spuntare se il documento rientra nel caso di modalità di fatturazione a stato di avanzamento" & vbNewLine & "lavori (SAL) con fasi definite.")
        ' Last tooltip. New field help should be added in this method so that it gets the same
        ' timing settings.
        toolTip1.SetToolTip(CheckBox26, "Spuntare se il documento è relativo ad una cessione intracomunitaria di mezzi di trasporto" & vbNewLine & "nuovi, ex art. 38, comma 4, decreto legge 331/1993, convertito con modificazioni" & vbNewLine & "dalla legge 427/1993")


    End Sub


End Class
