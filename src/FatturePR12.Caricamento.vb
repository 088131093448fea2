' Prepares the invoice form for electronic documents. On load it makes sure the FtPA database file
' and the ArchivioFtPR12 folders exist. Once the form is shown it fills the document grid, the
' fixed code lists in the combos, and the saved company, customer and PEC data. PEC settings and
' credentials are each kept as one row of TORVALIOOpzioni, picked by Descrizione: the Riempi
' methods copy Stato1 to Stato3 into text boxes, and the Save methods replace the row by deleting
' it and inserting it again. Each method that uses objConnection opens it when it is closed and,
' on its normal path, closes it before returning, even if a caller had it open.
Imports System.Data.OleDb
Imports System.IO
Partial Public Class FatturePR12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these controls. The tax-representative group
    ''' (CheckBox30, ComboBox34, TextBox222, these two radio buttons and the name boxes) is filled
    ''' or reset as one block when a saved document is loaded.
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
    ''' <summary>
    ''' CheckBox30 marks a tax representative and CheckBox29 a stable organisation. The document
    ''' loader sets both from numeric columns of the customer header, and it clears their boxes when
    ''' the value is not 1.
    ''' </summary>
    Friend WithEvents CheckBox30 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox29 As System.Windows.Forms.CheckBox
    Friend WithEvents Panel65 As System.Windows.Forms.Panel
    ''' <summary>
    ''' TextBox211 to TextBox215 are the five stable-organisation address boxes. The loader fills
    ''' them from the customer header's SO columns in descending box order.
    ''' </summary>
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
    ''' Returns the number of rows in Anagrafica. The value travels in the function's Object result,
    ''' since no As clause is given. Count(*) yields one row even for an empty table, so the single
    ''' Read always has a value and an empty table gives 0. The connection is closed on exit even
    ''' when it was already open on entry, so a caller that relies on it staying open must open it
    ''' again.
    ''' </summary>
    Public Function NumeroClienti()
        Dim numero As Integer = 0

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim strsql As Object = "SELECT Count(*) FROM Anagrafica"
        Dim com As OleDbCommand
        Dim rs As OleDbDataReader
        com = New OleDbCommand(strsql, objConnection)
        ' A plain reader is used for the single scalar. It must be closed before the connection
        ' is, as the steps below do.
        rs = com.ExecuteReader
        rs.Read()

        numero = rs(0)

        rs.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Return numero
    End Function

    ''' <summary>
    ''' Shown calls this before the company header and customer list are loaded, so DatiGeneraliNum
    ''' starts at 0 every time the form is shown.
    ''' </summary>
    Private Sub InizializzaDati()
        DatiGeneraliNum = 0
    End Sub

    ''' <summary>
    ''' Turns a lowercase ASCII letter code into uppercase and passes every other code through. 97
    ''' to 122 ('a' to 'z') lose 32, so 'm' (109) becomes 'M' (77), while digits, punctuation and
    ''' accented letters above 122 are returned as they came. IIf evaluates both branches and
    ''' returns Object, so the caller gets a boxed Integer.
    ''' </summary>
    Public Function Maius(ByVal KeyAscii As Integer)
        Maius = IIf(KeyAscii > 96 And KeyAscii < 123, KeyAscii - 32, KeyAscii)
    End Function

    ''' <summary>
    ''' Runs before the form first appears. The FtPA database file is fetched only when it is
    ''' missing from the startup folder. Only after that download is the CP table created in it, so
    ''' a file already in place is never altered here. Whatever the outcome of that block, the four
    ''' archive folders are then checked and created.
    ''' </summary>
    Private Sub FatturePR12_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If File.Exists(Application.StartupPath & "\FTPADB.mdb") = False Then
            Try
                Dim comptotale As Object
                Dim com As OleDbCommand
                Dim myUri301 As String = "http://www.download.example/public/Software/FTPADB.mdb.zip"
                ' The downloaded file is written under the startup folder with the .mdb name that
                ' the File.Exists test above looks for. Once the download succeeds, later loads
                ' skip this whole block.
                TCP00.DownloadFile(myUri301, Application.StartupPath + "\FTPADB.mdb")
                If objConnectionFTPA.State = ConnectionState.Closed Then
                    objConnectionFTPA.Open()
                End If
                Dim da4 As OleDbDataAdapter
                ' Jet DDL: counter is an autonumber key and text(255) a text field of up to 255
                ' characters. Every amount and rate column is declared as text, so these values
                ' come back from the table as strings.
                comptotale = "create table FattureElettronichePR12CorpoSalvaDatiGeneraliCP (ID counter primary key, IDFattura int, IDFatt int, Tipo text(255), Importo text(255), Aliquota text(255), Imponibile text(255), AliquotaIVA text(255), Ritenuta text(255), Natura text(255), RifAmministrazione text(255))"
                com = New OleDbCommand(comptotale, objConnectionFTPA)
                ' A CREATE TABLE returns no result set, so ExecuteScalar gives Nothing here. What
                ' matters is only that the statement ran without throwing.
                da4 = com.ExecuteScalar
                If objConnectionFTPA.State = ConnectionState.Open Then
                    objConnectionFTPA.Close()
                End If
            Catch ex As Exception
                ' The failure may come before or after the connection was opened. The state test
                ' closes it only when it is open.
                If objConnectionFTPA.State = ConnectionState.Open Then
                    objConnectionFTPA.Close()
                End If
                ' The two support numbers are read from Principale's TextBox3 and TextBox2 when
                ' the message is built, so they show whatever those boxes hold at that moment.
                MsgBox("Il File necessario per le FtPA non è installato ed, al momento, non è possibile scaricarlo dalla rete!" & vbNewLine & "Controllare la connesisone ad internet e riprovare." & vbNewLine & "Se il problema persiste contattare il fornitore del software al numero: " & Principale.TextBox3.Text & " oppure " & Principale.TextBox2.Text, MsgBoxStyle.Critical)
                ' Close only requests closing. Execution still continues past the Try to the
                ' folder checks below before the form goes away.
                Me.Close()
            End Try
        End If
        ' The archive root under Principale.PercorsoDati is created first, then its File, PdA and
        ' iPDAPR12 subfolders. Each is created only when absent, so on a repeat load the folders
        ' and the files in them are left as they are.
        If Not System.IO.Directory.Exists(Principale.PercorsoDati & "\ArchivioFtPR12") Then
            System.IO.Directory.CreateDirectory(Principale.PercorsoDati & "\ArchivioFtPR12")
        End If
        If Not System.IO.Directory.Exists(Principale.PercorsoDati & "\ArchivioFtPR12\File") Then
            System.IO.Directory.CreateDirectory(Principale.PercorsoDati & "\ArchivioFtPR12\File")
        End If
        If Not System.IO.Directory.Exists(Principale.PercorsoDati & "\ArchivioFtPR12\PdA") Then
            System.IO.Directory.CreateDirectory(Principale.PercorsoDati & "\ArchivioFtPR12\PdA")
        End If
        If Not System.IO.Directory.Exists(Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12") Then
            System.IO.Directory.CreateDirectory(Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12")
        End If
    End Sub

    ''' <summary>
    ''' Runs once the form is visible, after Load. Items are appended without clearing the combos
    ''' first, so the lists hold each code once only while Shown runs once per form instance. The
    ''' document grid is filled first, then the fixed code lists, then the data read from the
    ''' database: numbering, company header, customers, tooltips, year filter, PEC data and the two
    ''' file lists.
    ''' </summary>
    Private Sub FatturePR12_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        RiempiGrigliaDocumenti()
        RiempiComboIDPaese()

        ' ComboBox4 gets SU/SM and ComboBox5 gets LS/LN. When a document is loaded, their Text
        ' comes from the SU and SL columns of the supplier header.
        ComboBox4.Items.Add("SU")
        ComboBox4.Items.Add("SM")
        ComboBox5.Items.Add("LS")
        ComboBox5.Items.Add("LN")
        ' When a document is loaded, ComboBox10's Text is set from the third-party header's
        ' SoggettoEmittente column.
        ComboBox10.Items.Add("CC") 'Cessionario/Committente
        ComboBox10.Items.Add("TZ") 'Terzo
        ' The six document-type codes, in numeric order. No item is preselected, so the combo
        ' stays empty until the user chooses one or a document sets it.
        ComboBox11.Items.Add("TD01") 'Fattura
        ComboBox11.Items.Add("TD02") 'Acconto/Anticipo su Fattura
        ComboBox11.Items.Add("TD03") 'Acconto/Anticipo su Parcella
        ComboBox11.Items.Add("TD04") 'Nota di Credito
        ComboBox11.Items.Add("TD05") 'Nota di Debito
        ComboBox11.Items.Add("TD06") 'Parcella

        ' The currency list comes from a helper and is not fixed in this method.
        RiempiComboDivisa()

        ComboBox13.Items.Add("RT01") 'Persone Fisiche
        ComboBox13.Items.Add("RT02") 'Persone Giuridiche

        Riempicombobox14()

        ComboBox15.Items.Add("NO") 'Fattura non Emessa con modalità Spec. prevista da Art.73 DPR633
        ComboBox15.Items.Add("SI") 'Fattura Emessa con modalità Spec. previste da Art.73 DPR633
        ' The index is taken from the caret position of the combo's edit text. With the caret at
        ' position 0 this selects the first item, "NO".
        ComboBox15.SelectedIndex = ComboBox15.SelectionStart

        RiempiCombobox16()

        ComboBox18.Items.Add("SC")
        ComboBox18.Items.Add("MG")
        ' The empty first item stands for no choice. When the index resolves to 0, the combo
        ' starts blank rather than on "SC".
        ComboBox19.Items.Add("")
        ComboBox19.Items.Add("SC")
        ComboBox19.Items.Add("PR")
        ComboBox19.Items.Add("AB")
        ComboBox19.Items.Add("AC")
        ComboBox19.SelectedIndex = ComboBox19.SelectionStart
        ' The first four items are code systems. The last two are plain labels for supplier and
        ' customer article codes.
        ComboBox20.Items.Add("EAN")
        ComboBox20.Items.Add("SSC")
        ComboBox20.Items.Add("TARIC")
        ComboBox20.Items.Add("CPV")
        ComboBox20.Items.Add("Codice Art Fornitore")
        ComboBox20.Items.Add("Codice Art Cliente")

        ComboBox21.Items.Add("SC")
        ComboBox21.Items.Add("MG")
        ComboBox22.Items.Add("") 'Non Presente
        ComboBox22.Items.Add("SI") 'Presente
        ' As with ComboBox15, the caret position supplies the index. At position 0 the empty "not
        ' present" item is selected.
        ComboBox22.SelectedIndex = ComboBox22.SelectionStart

        ' This single item is prompt text, not a code. Nothing else is added to ComboBox23 here.
        ComboBox23.Items.Add("Inserire la tipologia del dato")

        ComboBox29.Items.Add("I") 'Immediata
        ComboBox29.Items.Add("D") 'Differita
        ComboBox29.Items.Add("S") 'Split Payment
        ' SelectedItem matches by value, so "S" selects the third item and split payment is the
        ' default shown.
        ComboBox29.SelectedItem = "S"

        ' The three TP payment-condition codes. No default is set, so the combo starts empty.
        ComboBox30.Items.Add("TP01") 'con pagamento
        ComboBox30.Items.Add("TP02") 'senza pagamento
        ComboBox30.Items.Add("TP03") 'Acconto Pagato
        RiempiCombobox31()
        RiempiCombobox61()
        RiempiComboboxNatura()

        ' Compression and format choices for attachments each start with an empty item, meaning
        ' none.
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

        riempicombonumerazione()

        ' The counter is reset here, after the combos are built and before the company header data
        ' is read.
        InizializzaDati()

        CaricaDatiIntestazioneDatiSocietari()
        riempicomboclienti()
        TipTip()

        riempicombonumerazione()

        filtroanno()

        ' Credentials are read before settings. Each helper opens and closes the connection
        ' itself, so the order between them does not depend on connection state.
        RiempiCredenzialiPEC()
        RiempiImpostazioniPEC()
        AggiornaListaPdA()

        ' The serial is copied from Principale before the iPDAPR12 list is refreshed, so that list
        ' is built with TextBox370 already filled.
        TextBox370.Text = Principale.SERIALC.Text
        AggiornaListaiPDAPR12()
    End Sub

    ''' <summary>
    ''' Copies the single ImpostazioniPEC row of TORVALIOOpzioni into TextBox347, TextBox348 and
    ''' TextBox349 (Stato1 to Stato3). A count runs first, so with no row the boxes keep their
    ''' current text instead of failing on an empty reader. With several rows, only the first one
    ''' returned is used.
    ''' </summary>
    Private Sub RiempiImpostazioniPEC()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim strsql As Object = "SELECT count(*) FROM TORVALIOOpzioni WHERE Descrizione='ImpostazioniPEC'"
        Dim com As OleDbCommand
        Dim rs As OleDbDataReader
        Dim intNumero As Integer
        com = New OleDbCommand(strsql, objConnection)
        ' The count returns one row in every case, so the single Read always has a value to take.
        rs = com.ExecuteReader
        rs.Read()
        intNumero = rs(0)
        rs.Close()
        If intNumero > 0 Then
            strsql = "SELECT Stato1,Stato2,Stato3 FROM TORVALIOOpzioni WHERE Descrizione='ImpostazioniPEC'"
            Dim com2 As OleDbCommand = New OleDbCommand(strsql, objConnection)
            Dim rs2 As OleDbDataReader = com2.ExecuteReader
            rs2.Read()
            ' ToString turns a NULL Stato value into empty text rather than failing.
            TextBox347.Text = rs2(0).ToString
            TextBox348.Text = rs2(1).ToString
            TextBox349.Text = rs2(2).ToString
            rs2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Copies the single CredenzialiPEC row into the credential boxes, with the same
    ''' count-then-read pattern as the settings. With no row, the boxes are left unchanged.
    ''' </summary>
    Private Sub RiempiCredenzialiPEC()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim strsql As Object = "SELECT count(*) FROM TORVALIOOpzioni WHERE Descrizione='CredenzialiPEC'"
        Dim com As OleDbCommand
        Dim rs As OleDbDataReader
        Dim intNumero As Integer

        com = New OleDbCommand(strsql, objConnection)
        rs = com.ExecuteReader
        rs.Read()
        intNumero = rs(0)
        rs.Close()
        If intNumero > 0 Then
            strsql = "SELECT Stato1,Stato2,Stato3 FROM TORVALIOOpzioni WHERE Descrizione='CredenzialiPEC'"
            Dim com2 As OleDbCommand = New OleDbCommand(strsql, objConnection)
            Dim rs2 As OleDbDataReader = com2.ExecuteReader
            rs2.Read()
            ' The box order is not numeric: Stato1 goes to TextBox342, Stato2 to TextBox343 and
            ' Stato3 to TextBox341. SaveCredenzialiPEC writes the boxes back with the same
            ' mapping.
            TextBox342.Text = rs2(0).ToString
            TextBox343.Text = rs2(1).ToString
            TextBox341.Text = rs2(2).ToString
            rs2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Replaces the CredenzialiPEC row: every row with that Descrizione is deleted, then one row is
    ''' inserted from TextBox342, TextBox343 and TextBox341. The two statements run separately, so
    ''' if the insert fails no row is left, and the next RiempiCredenzialiPEC leaves the boxes
    ''' untouched.
    ''' </summary>
    Private Sub SaveCredenzialiPEC()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim da2 As OleDbDataAdapter
        ' DELETE * is Jet syntax. Removing every matching row keeps the table at one row per
        ' Descrizione after the insert.
        Dim comptotale As Object = "DELETE * FROM TORVALIOOpzioni WHERE Descrizione='CredenzialiPEC'"
        Dim com As OleDbCommand
        com = New OleDbCommand(comptotale, objConnection)
        da2 = com.ExecuteScalar
        Dim da4 As OleDbDataAdapter
        ' OleDb binds ? placeholders by position, not by name. The three AddWithValue calls must
        ' therefore stay in Stato1, Stato2, Stato3 order, and the @ names only label them.
        comptotale = "INSERT INTO TORVALIOOpzioni (Descrizione,Stato1,Stato2,Stato3) VALUES ('CredenzialiPEC',?,?,?)"
        Dim com2 As OleDbCommand
        com2 = New OleDbCommand(comptotale, objConnection)
        com2.Parameters.AddWithValue("@Stato1", TextBox342.Text)
        com2.Parameters.AddWithValue("@Stato2", TextBox343.Text)
        com2.Parameters.AddWithValue("@Stato3", TextBox341.Text)
        da4 = com2.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        MsgBox("Credenziali PEC Salvate.", MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Replaces the ImpostazioniPEC row the same way: delete all rows with that Descrizione, then
    ''' insert one from TextBox347, TextBox348 and TextBox349 in Stato order.
    ''' </summary>
    Private Sub SaveImpostazioniPEC()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim da2 As OleDbDataAdapter
        Dim comptotale As Object = "DELETE * FROM TORVALIOOpzioni WHERE Descrizione='ImpostazioniPEC'"
        Dim com As OleDbCommand
        com = New OleDbCommand(comptotale, objConnection)
        da2 = com.ExecuteScalar
        Dim da4 As OleDbDataAdapter
        comptotale = "INSERT INTO TORVALIOOpzioni (Descrizione,Stato1,Stato2,Stato3) VALUES ('ImpostazioniPEC',?,?,?)"
        Dim com2 As OleDbCommand
        com2 = New OleDbCommand(comptotale, objConnection)
        ' As above, these values bind to the ? placeholders in the order they are added.
        com2.Parameters.AddWithValue("@Stato1", TextBox347.Text)
        com2.Parameters.AddWithValue("@Stato2", TextBox348.Text)
        com2.Parameters.AddWithValue("@Stato3", TextBox349.Text)
        da4 = com2.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        MsgBox("Credenziali PEC Salvate.", MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Sets the form's tooltip timings and attaches a help text to each header and body control.
    ''' </summary>
    Private Sub TipTip()
        ' Delays are in milliseconds. A tip stays for 5 seconds, appears after 1 second of
        ' hovering, and reappears after 0.5 seconds when moving to another control. ShowAlways
        ' shows tips even while the form is not the active window.
        toolTip1.AutoPopDelay = 5000
        toolTip1.InitialDelay = 1000
        toolTip1.ReshowDelay = 500
        toolTip1.ShowAlways = True

        'TAB PRINCIPALE
        'intestazione 
        toolTip1.SetToolTip(Me.TextBox3, "Inserire qui il Codice Fiscale del Trasmittente.")
        ' Each SetToolTip call binds one text to one control. Calling it again for the same
        ' control replaces the earlier text.
        toolTip1.SetToolTip(Me.TextBox4, "Inserire qui numero progressiovo di invio dei documenti da parte del Trasmittente. (non ripetere valori di invii scartati)")
        toolTip1.SetToolTip(Me.TextBox6, "Inserire qui il codice del destinatario.")
        toolTip1.SetToolTip(Me.TextBox11, "Inserire qui la partita IVA (se persona giuridica) o il Codice Fiscale (se persona fisica) del Cedente Prestatore.")
        ' vbNewLine places line breaks inside the tip, so long texts show as several short lines.
        toolTip1.SetToolTip(Me.CheckBox4, "il cedente/prestatore è un soggetto che non risiede in Italia ma che, in Italia," & Microsoft.VisualBasic.vbNewLine & "dispone di una stabile organizzazione attraverso la quale svolge la propria attività" & Microsoft.VisualBasic.vbNewLine & "(cessioni di beni o prestazioni di servizi oggetto di fatturazione)")
        toolTip1.SetToolTip(Me.CheckBox5, "il cedente/prestatore è una società iscritta nel registro delle imprese e come" & Microsoft.VisualBasic.vbNewLine & "tale ha l’obbligo di indicare in tutti i documenti anche i dati relativi all’iscrizione" & Microsoft.VisualBasic.vbNewLine & "art. 2250 codice civile)")
        toolTip1.SetToolTip(Me.TextBox43, "Inserire qui la partita IVA (se persona giuridica) o il Codice Fiscale (se persona fisica)" & Microsoft.VisualBasic.vbNewLine & "del Rappresentante Fiscale.")
        toolTip1.SetToolTip(Me.TextBox56, "Inserire qui la partita IVA (se persona giuridica) o il Codice Fiscale (se persona fisica)" & Microsoft.VisualBasic.vbNewLine & "del Cessionario Committente.")
        toolTip1.SetToolTip(Me.TextBox70, "Inserire qui la partita IVA (se persona giuridica) o il Codice Fiscale (se persona fisica)" & Microsoft.VisualBasic.vbNewLine & "del Terzo Intermediario.")
        ' This tip explains the same CC and TZ codes that Shown adds to ComboBox10.
        toolTip1.SetToolTip(Me.ComboBox10, "indicare 'CC' se la fattura è stata compilata da parte del cessionario/committente," & Microsoft.VisualBasic.vbNewLine & "'TZ' se è stata compilata da un soggetto terzo.")
        'datiGeneraliCorpo
        toolTip1.SetToolTip(Me.CheckBox2, "Spuntare se il cedente/prestatore è soggetto a ritenuta a titolo di acconto o a titolo definitivo")
        toolTip1.SetToolTip(Me.CheckBox9, "Spuntare se sulla tipologia di documento/operazione è previsto l’assolvimento dell'imposta" & Microsoft.VisualBasic.vbNewLine & "di bollo in ottemperanza all’art. 6, c. 2, del DM 17 giugno 2014")
        toolTip1.SetToolTip(Me.CheckBox12, "va indicato 'SI' se il documento è stato emesso secondo le modalità ex articolo 73.")
        toolTip1.SetToolTip(Me.CheckBox10, "Spuntare se il cedente/prestatore è un soggetto tenuto al versamento del contributo" & Microsoft.VisualBasic.vbNewLine & "previdenziale alla propria cassa di categoria o all’INPS (o ad entrambi)")
        toolTip1.SetToolTip(Me.CheckBox11, "Spuntare se si vuole dare evidenza del fatto che sull’importo totale del documento" & Microsoft.VisualBasic.vbNewLine & "viene applicato dal cedente/prestatore uno sconto o una maggiorazione")
        'datiBeniServizi
        toolTip1.SetToolTip(Me.CheckBox25, "Spuntare se si vuole dare evidenza del fatto che l’articolo descritto nella riga di dettaglio" & Microsoft.VisualBasic.vbNewLine & "rientra tra quelli codificati secondo tipologie di codifica conosciute" & Microsoft.VisualBasic.vbNewLine & "(es. CPV, EAN, TARIC …)")
        toolTip1.SetToolTip(Me.CheckBox22, "Spuntare se sul corrispettivo pattuito relativo al bene/servizio della riga di dettaglio," & Microsoft.VisualBasic.vbNewLine & "il cedente/prestatore applica maggiorazioni oppure sconti")
        toolTip1.SetToolTip(Me.CheckBox23, "Spuntare se si vuole dare evidenza di informazioni aggiuntive che il destinatario ha richiesto" & Microsoft.VisualBasic.vbNewLine & "di inserire nel documento, da riferire ad ogni singola riga di dettaglio" & Microsoft.VisualBasic.vbNewLine & "del documento stesso, aventi utilità di carattere gestionale o di altra natura")
        'Dati Riepilogo
        toolTip1.SetToolTip(Me.ComboBox29, "indica il regime di esigibilità dell’IVA (D:differita o I:immediata S:split payment).")
        'dati ordine acquisto
        toolTip1.SetToolTip(Me.CheckBox13, "Spuntare se si vuole dare evidenza del fatto che il documento (fattura o simili) è emesso" & Microsoft.VisualBasic.vbNewLine & "a fronte di un ordine di acquisto al quale fa riferimento")
        ' The order, contract, convention, receipt and linked-invoice sections each get the same
        ' CUP and CIG tip pair on their own two boxes.
        toolTip1.SetToolTip(Me.TextBox97, "il campo deve contenere il Codice Unitario Progetto nel rispetto del formato alfanumerico previsto.")
        toolTip1.SetToolTip(Me.TextBox98, "il campo deve contenere il Codice Identificativo Gara nel rispetto del formato alfanumerico previsto.")
        'dati contratti
        toolTip1.SetToolTip(Me.CheckBox14, "Spuntare se si vuole dare evidenza del fatto che il documento (fattura o simili) è emesso" & Microsoft.VisualBasic.vbNewLine & "a fronte di una fornitura/prestazione regolata da un contratto")
        toolTip1.SetToolTip(Me.TextBox100, "il campo deve contenere il Codice Unitario Progetto nel rispetto del formato alfanumerico previsto.")
        toolTip1.SetToolTip(Me.TextBox99, "il campo deve contenere il Codice Identificativo Gara nel rispetto del formato alfanumerico previsto.")
        'dati convenzione 
        toolTip1.SetToolTip(Me.CheckBox15, "Spuntare se si vuole dare evidenza del fatto che il documento (fattura o simili) è emesso" & Microsoft.VisualBasic.vbNewLine & "a fronte di una fornitura/prestazione regolata da una convenzione")
        toolTip1.SetToolTip(Me.TextBox106, "il campo deve contenere il Codice Unitario Progetto nel rispetto del formato alfanumerico previsto.")
        toolTip1.SetToolTip(Me.TextBox105, "il campo deve contenere il Codice Identificativo Gara nel rispetto del formato alfanumerico previsto.")
        'dati ricezione 
        toolTip1.SetToolTip(Me.CheckBox16, "Spuntare se si vuole dare evidenza del fatto che il documento (fattura o simili) è emesso" & Microsoft.VisualBasic.vbNewLine & "a fronte di una fornitura per la quale il destinatario ha previsto una procedura" & Microsoft.VisualBasic.vbNewLine & "di ricezione, identificata e registrata sui propri sistemi informativi")
        toolTip1.SetToolTip(Me.TextBox112, "il campo deve contenere il Codice Unitario Progetto nel rispetto del formato alfanumerico previsto.")
        toolTip1.SetToolTip(Me.TextBox111, "il campo deve contenere il Codice Identificativo Gara nel rispetto del formato alfanumerico previsto.")
        'fatture collegate
        toolTip1.SetToolTip(Me.CheckBox17, "Spuntare se si vuole dare evidenza del fatto che il documento (fattura o simili) è collegato" & Microsoft.VisualBasic.vbNewLine & "ad una fattura precedentemente emessa (è il caso, ad esempio, delle note di" & Microsoft.VisualBasic.vbNewLine & "credito o delle fatture di conguaglio a fronte di precedenti fatture di acconto)")
        toolTip1.SetToolTip(Me.TextBox118, "il campo deve contenere il Codice Unitario Progetto nel rispetto del formato alfanumerico previsto.")
        toolTip1.SetToolTip(Me.TextBox117, "il campo deve contenere il Codice Identificativo Gara nel rispetto del formato alfanumerico previsto.")
        'SAL
        toolTip1.SetToolTip(Me.CheckBox18, "Spuntare se il documento rientra nel caso di modalità di fatturazione a stato di avanzamento" & Microsoft.VisualBasic.vbNewLine & "lavori (SAL) con fasi definite.")
        'dati trasporto mezzi
        toolTip1.SetToolTip(Me.CheckBox26, "Spuntare se il documento è relativo ad una cessione intracomunitaria di mezzi di trasporto" & Microsoft.VisualBasic.vbNewLine & "nuovi, ex art. 38, comma 4, decreto legge 331/1993, convertito con modificazioni" & Microsoft.VisualBasic.vbNewLine & "dalla legge 427/1993")

    End Sub

End Class
