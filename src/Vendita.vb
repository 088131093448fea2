' Runs a point-of-sale form that looks up one article at a time by barcode or internal code and
' adds it as a row to the sale grid DataGridView1. Vendi appends the row, recomputes the two
' totals over every row, then runs the stock and customer routines, and canc clears the article
' fields for the next code. On load the form sets ModuloROL from the database, adapts the
' administrator-only controls and fills the warehouse, operator and customer lists. The parallel
' arrays MAGAZZINO, DIPENDENTE and CLIENTE map each list index to a database ID. The loading and
' saving methods open the shared objConnection when it is closed and close it when they finish;
' rows still in the grid when the form closes are stored under one new list ID.
Imports System.IO
Imports System.Data.OleDb

Partial Public Class Vendita

    Inherits System.Windows.Forms.Form
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents PictureBoxImg As System.Windows.Forms.PictureBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Button29 As System.Windows.Forms.Button
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents ComboBoxMagazzinoStornoID As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxMagazzinoStorno As System.Windows.Forms.ComboBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Public WithEvents TCP00 As System.Net.WebClient
    ''' <summary>
    ''' Set to 1 by riempicombodipendenticlienti when Anagrafica has rows, otherwise 0; Vendi reads
    ''' it to decide whether the sale is also assigned to a customer.
    ''' </summary>
    Dim PresenzaClienti As Integer
    ''' <summary>
    ''' MySQL connection used only by sincronizza, which opens it when closed and closes it after
    ''' the UPDATE.
    ''' </summary>
    Dim objConnection3 As MySql.Data.MySqlClient.MySqlConnection
    ''' <summary>
    ''' Shop name that sincronizza uses to pick this shop's row in the network table.
    ''' </summary>
    Private NomeLocale As String

    Private Declare Function InternetGetConnectedState Lib "wininet.dll" (ByRef Description As Int32, ByVal ReservedValue As Int32) As Boolean

    ''' <summary>
    ''' The list is written only when the grid holds at least one row, so closing an empty form
    ''' takes no new IDLista.
    ''' </summary>
    Private Sub Vendita_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'se ci sono righe nel carrello
        If DataGridView1.Rows.Count > 0 Then
            SalvaListaVendite()
        End If
    End Sub

    ''' <summary>
    ''' ControllaROL runs first, so ModuloROL is already set before the controls and lists are
    ''' prepared.
    ''' </summary>
    Private Sub Vendita_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'modalità ROL

        ControllaROL()

        'se accensione da parte dell'amministratore!!!
        If Principale.TextBox1.Text <> "Amministratore" Then
            TextBox4.Visible = False
            Label4.Visible = False
            CheckBox1.Visible = False
        Else
            TextBox4.Visible = True
            Label4.Visible = True
            TextBox9.Enabled = True
            CheckBox1.Visible = True
        End If

        ' RadioButton1 makes TextBox1 changes trigger the barcode lookup, and the quantity starts
        ' at "0", which Vendi treats as not yet entered.
        RadioButton1.Checked = True
        TextBox13.Text = "0"
        riempicombomagazzini()
        riempicombodipendenticlienti()


    End Sub
    ''' <summary>
    ''' With On Error Resume Next, a failing step is skipped and the next one runs; a failed count
    ''' leaves RegistrazioneUscita at 0, so ModuloROL ends at 0.
    ''' </summary>
    Private Sub ControllaROL()

        On Error Resume Next

        Dim RegistrazioneUscita As Integer

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        'CONTROLLO CHE L'ULTIMO ACCESSO NON DEBBA ESSERE REGISTRATO COME ROL e nemmeno come USCITA!
        Dim stringa5 As String
        stringa5 = "SELECT Sblocco FROM DatiSoftware WHERE ID=0"
        Dim comando2 As OleDbCommand = New OleDbCommand(stringa5, objConnection)
        Dim Lettore2 As OleDbDataReader = comando2.ExecuteReader()
        Lettore2.Read()
        ' The Sblocco value of row ID=0 gets the suffix "MMS" to form the Note2 filter; for
        ' example, Sblocco "X" gives Note2 "XMMS".
        Dim Giorno As String = Lettore2.Item(0)
        Lettore2.Close()

        stringa5 = "SELECT Count(*) FROM Table19 WHERE (CODICE='ROL' AND CampoA2='B') and Note2=?"
        Dim comando As OleDbCommand = New OleDbCommand(stringa5, objConnection)
        comando.Parameters.AddWithValue("?", Giorno & "MMS")
        Dim Lettore As OleDbDataReader = comando.ExecuteReader()
        Lettore.Read()
        RegistrazioneUscita = Lettore.Item(0)
        Lettore.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' Exactly one matching ROL row sets ModuloROL to 1; no match or two or more matches give
        ' 0.
        If RegistrazioneUscita = 1 Then
            ModuloROL = 1
        Else
            ModuloROL = 0
        End If

    End Sub

    Private Sub riempicombomagazzini()

        ' Normal execution also falls through to the errorhandler label, where Err.Number being 0
        ' skips the error branch.
        On Error GoTo errorhandler

        ComboBox1.Items.Clear()
        ComboBoxMagazzinoStorno.Items.Clear()

        ComboBoxMagazzinoStornoID.Items.Clear()


        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim conta As Integer
        Dim stringa5 As String

        ' The count uses the same 'ecommerce' filter as the list query below, so the array size
        ' and the number of rows read agree.
        stringa5 = "SELECT count(*) FROM Magazzino WHERE Nome<>'ecommerce' "
        Dim comando As OleDbCommand = New OleDbCommand(stringa5, objConnection)
        Dim Lettore As OleDbDataReader = comando.ExecuteReader()
        Lettore.Read()
        conta = Lettore.Item(0)
        Lettore.Close()

        If conta > 0 Then


            ComboBox1.Enabled = True
            ComboBox1.Text = ""


            stringa5 = "SELECT ID,Nome FROM  Magazzino WHERE Nome<>'ecommerce'  ORDER BY Nome"
            Dim comando5 As OleDbCommand = New OleDbCommand(stringa5, objConnection)
            Dim Lettore5 As OleDbDataReader = comando5.ExecuteReader()
            Dim i As Integer
            ' MAGAZZINO(i) holds the ID of ComboBox1 item i, and ComboBoxMagazzinoStornoID holds
            ' the same IDs beside ComboBoxMagazzinoStorno. All three are filled in the same Nome
            ' order, so a selected index maps directly to its warehouse ID.
            ReDim MAGAZZINO(conta - 1)
            For i = 0 To conta - 1
                Lettore5.Read()
                ComboBox1.Items.Add(Lettore5.Item(1))

                MAGAZZINO(i) = Lettore5.Item(0)

                ComboBoxMagazzinoStorno.Items.Add(Lettore5.Item(1))

                ComboBoxMagazzinoStornoID.Items.Add(Lettore5.Item(0))

            Next i
            Lettore5.Close()


            ' ComboBox1's text was just emptied, so SelectionStart is 0 and the first warehouse in
            ' name order becomes selected.
            ComboBox1.SelectedIndex = ComboBox1.SelectionStart

            ComboBoxMagazzinoStorno.SelectedIndex = ComboBoxMagazzinoStorno.SelectionStart

        Else

            ComboBox1.Enabled = False
            ComboBox1.Text = "Nessun magazzino"
            MsgBox("Prima di poter scaricare la merce" & Chr(13) & _
                   "bisogna inserire almeno un magazzino" & Chr(13) & _
                   "e quindi procedere al carico merce.", _
                 MsgBoxStyle.Information)
            ' Without a warehouse no sale can be made, so the form closes after the message.
            Me.Close()

        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

errorhandler:
        If Err.Number = Nothing Then
        Else
            If Lettore IsNot Nothing AndAlso Not Lettore.IsClosed Then
                Lettore.Close()
            End If
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            ' The error branch closes the count reader and the connection, tells the user the
            ' error number and form name, and then appends the details to Error.log.
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim LogPath As String = Application.StartupPath & "\Error.log"
            ' Each entry is one line in Error.log in the startup folder, with the day/month/year,
            ' hour:minute, error number and description.
            File.AppendAllText(LogPath, DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

    End Sub
    ''' <summary>
    ''' Selects each warehouse in turn and returns 1 at the first one where TextBox14 holds a
    ''' positive number, otherwise 0. ComboBox1 is left on the warehouse found, or on the last one
    ''' tried. TextBox14 must hold numeric text, because Int fails on an empty string.
    ''' </summary>
    Private Function CercaGiacenza() As Integer
        Dim conta As Integer
        conta = ComboBox1.Items.Count

        Dim num As Integer
        For num = 0 To conta - 1

            ComboBox1.SelectedIndex = ComboBox1.SelectionStart + num
            If Int(TextBox14.Text) > 0 Then

                Return 1
            End If
        Next num

        Return 0
    End Function

    Private Sub TextBox13_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox13.KeyPress
        ' Only digits and backspace (character code 8) are accepted as keystrokes, so a typed
        ' quantity has no sign or decimal part.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 Then
            e.Handled = True
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Vendi()

        ' In fast mode the focus returns to the barcode box, so the next scan can follow at once.
        If CheckBox2.Checked = True Then
            TextBox1.Focus()
        End If

    End Sub
    Private Sub Vendi()

        'CONTROLLI SULLA VENDITA AD UNA SOLA (1) QUANTITA

        If (TextBox13.Text = "0" Or TextBox13.Text = "") Then
            ' An empty or "0" quantity can be changed to 1 here; declining stops before anything
            ' is added to the grid.
            If MsgBox("Attenzione! La quantità di vendita è 0! Continuare impostandola ad 1?", _
                            MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                TextBox13.Text = "1"
            Else
                MsgBox("Vendita non eseguita.", MsgBoxStyle.Information)
                Exit Sub
            End If

        End If
        ' Fast mode always sells one piece, whatever was typed. An article that has rows in
        ' DataGridView2 needs an identifier chosen, so it is refused and the fields are cleared.
        If CheckBox2.Checked = True Then
            TextBox13.Text = 1
            If DataGridView2.RowCount > 0 Then
                MsgBox("Il prodotto selezionato è un prodotto 'Multi BarCode'!" & vbCrLf & "Impossibile vendere in modalità 'Vandira Rapida'", MsgBoxStyle.Exclamation)
                canc()
                Exit Sub
            End If
        End If

        'GESTIONE FORZATURA
        If VenditaOK = 0 Then
            'evento scatenato dal controllo scarico

            MsgBox("La merce NON è stata Venduta.")
            canc()
            Exit Sub
        End If

        ' The new row is always the last one, so every cell below is written through RowCount - 1.
        DataGridView1.Rows.Add(1)
        ' Cells 0 to 7 are the ones SalvaListaVendite saves. Cells 8 to 10 (the formatted
        ' TextBox23 value, the identifier in TextBox22 and the barcode) are kept only in the grid.
        DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(0).Value = TextBox17.Text
        DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(1).Value = TextBox3.Text
        DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(2).Value = TextBox13.Text
        'cells(3)=prezzo
        DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(4).Value = TextBox2.Text
        DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(6).Value = TextBox19.Text


        DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(8).Value = Principale.ControlloDecimali(TextBox23.Text)

        DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(9).Value = TextBox22.Text


        DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(10).Value = TextBox1.Text


        ' The payment starts as Contanti, and later checks overwrite it, so RadioButton5 wins over
        ' RadioButton4.
        Dim TipoPagamento As String
        TipoPagamento = ("Contanti")
        If RadioButton4.Checked = True Then
            TipoPagamento = ("Assegni")
        End If
        If RadioButton5.Checked = True Then
            TipoPagamento = ("Carta")
        End If
        DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(7).Value = TipoPagamento


        ' An empty or non-numeric list price becomes "0,00" before it can be copied to cell 3 when
        ' RadioButton6 is checked.
        If TextBox9.Text = "" Or IsNumeric(TextBox9.Text) = False Then
            TextBox9.Text = "0,00"
        End If
        ' The S/N mark in cell 5 decides which of the two totals the row is added to below.
        If CheckBox1.Checked = True Then
            DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(5).Value = "S"
        Else
            DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(5).Value = "N"
        End If

        'vedere vendita a prezzo di listino
        If RadioButton6.Checked = True Then
            DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(3).Value = Principale.ControlloDecimali(TextBox9.Text)
        Else
            DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(3).Value = Principale.ControlloDecimali(TextBox10.Text)
        End If

        Dim TOTALE As Double
        Dim NODESCONTO As Double
        NODESCONTO = 0
        Dim DESCONTO As Double
        DESCONTO = 0
        Dim counter As Integer
        ' The totals are rebuilt from every row on each sale rather than incremented. For example,
        ' rows of 2 × 3,50 marked S and 1 × 10 marked N give DESCONTO 7, NODESCONTO 10, TextBox16
        ' 7 and TextBox18 17.
        For counter = 0 To DataGridView1.RowCount - 1

            If DataGridView1.Rows(counter).Cells(5).Value = "S" Then
                DESCONTO = DESCONTO + (DataGridView1.Rows(counter).Cells(2).Value * 1 * DataGridView1.Rows(counter).Cells(3).Value)

            Else
                NODESCONTO = NODESCONTO + (DataGridView1.Rows(counter).Cells(2).Value * 1 * DataGridView1.Rows(counter).Cells(3).Value)
            End If

        Next counter

        TextBox16.Text = Principale.ControlloDecimali(DESCONTO)
        TOTALE = (DESCONTO + NODESCONTO) * 1
        TextBox18.Text = Principale.ControlloDecimali(TOTALE)

        ' controlloDUE_ZERO is tested only after movimento returns, so CALCOLASTATICO must stay
        ' after that call, and calcolagiacenza runs last in both cases.
        movimento()        'dentro c'è con controllodue zero e assegna vendita
        If controlloDUE_ZERO = 1 Then
            CALCOLASTATICO()
        End If
        calcolagiacenza()

        ' Both branches clear the quantity and report the sale. Only with customers present is the
        ' sale assigned to the selected customer and CaricaTesseraFidelity called.
        If PresenzaClienti = 1 Then
            assegnaVENDITACLI() 'assegna vendita ai clienti

            CaricaTesseraFidelity()
            TextBox13.Text = ""

            If CheckBox2.Checked = True Then
                Beep()
            Else
                MsgBox("La merce è stata Venduta.")
            End If

        Else
            TextBox13.Text = ""
            If CheckBox2.Checked = True Then
                Beep()
            Else
                MsgBox("La merce è stata Venduta (vendita non inserita nelle statistiche clienti)")
            End If
        End If


        ' canc resets only the article fields, so the grid and its totals carry on to the next
        ' sale.
        canc()

    End Sub

    ''' <summary>
    ''' Fills the operator list (ComboBox2, DIPENDENTE) and the customer list (ComboBox3,
    ''' CLIENTE) in the same way as Carrello. PresenzaClienti is 1 when there are customers, so
    ''' that the sale can be written to their statistics.
    ''' </summary>
    Private Sub riempicombodipendenticlienti()
        ComboBox2.Items.Clear()
        ComboBox3.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' The count sizes DIPENDENTE before the rows are read, so index i of ComboBox2 and
        ' DIPENDENTE(i) refer to the same operator.
        Dim conta As Integer = New OleDbCommand("SELECT count(*) FROM Dipendenti", objConnection).ExecuteScalar()
        If conta > 0 Then
            ReDim DIPENDENTE(conta - 1)
            Dim rd As OleDbDataReader = New OleDbCommand("SELECT ID,Nome,Cognome FROM Dipendenti ORDER BY Cognome", objConnection).ExecuteReader()
            For i As Integer = 0 To conta - 1
                rd.Read()
                ComboBox2.Items.Add(rd(2) & " " & rd(1))
                DIPENDENTE(i) = rd(0)
            Next
            rd.Close()
            ' The first operator in surname order is preselected. Unlike the warehouse case, an
            ' empty list only disables the box and the form stays open.
            ComboBox2.SelectedIndex = 0
        Else
            ComboBox2.Enabled = False
            ComboBox2.Text = "Nessun Dipendente"
            MsgBox("Prima di poter vendere la merce" & vbCr & "bisogna inserire almeno un Dipendente.", MsgBoxStyle.Information)
        End If
        conta = New OleDbCommand("SELECT count(*) FROM Anagrafica", objConnection).ExecuteScalar()
        If conta > 0 Then
            PresenzaClienti = 1
            ReDim CLIENTE(conta - 1)
            Dim rd As OleDbDataReader = New OleDbCommand("SELECT ID,RagioneSociale,Cognome,Nome FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome", objConnection).ExecuteReader()
            For i As Integer = 0 To conta - 1
                rd.Read()
                ' A customer with a company name shows as "RagioneSociale (Cognome Nome)" and one
                ' without as "Cognome Nome". For example, "Rossi Srl (Bianchi Anna)" or "Bianchi
                ' Anna".
                If rd(1).ToString <> "" Then
                    ComboBox3.Items.Add(rd(1) & " (" & rd(2) & " " & rd(3) & ")")
                Else
                    ComboBox3.Items.Add(rd(2) & " " & rd(3))
                End If
                CLIENTE(i) = rd(0)
            Next
            rd.Close()
            ' Selecting the first customer ensures that a sale made while PresenzaClienti is 1 has
            ' a customer.
            ComboBox3.SelectedIndex = 0
        Else
            PresenzaClienti = 0
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        ' As in CaricoMerce, a code typed by barcode is looked up at once.
        If RadioButton1.Checked And TextBox1.Text.TrimEnd(" ") <> "" Then
            cercaprodotto()
        End If
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        ' The lookup by internal code runs only with RadioButton2 checked and text present, so
        ' canc emptying TextBox2 starts no lookup.
        If RadioButton2.Checked And TextBox2.Text <> "" Then
            cercaprodotto()
        End If
    End Sub

    Private Sub cercaprodotto()
        ' The article of the code is shown (riempicampidamerce3 picks the single row or lists the
        ' identifiers), with the stock of the warehouse and the sale enabled.
        TextBox22.Text = ""
        ' TextBox22 is emptied first, so an identifier from the previous article does not stay
        ' with the new one.
        riempicampidamerce3()
        calcolagiacenza()
        provabottone()
        attivasecondostep()
        ' A 12-character code is labelled for UPC printing and any other length for EAN-13; for
        ' example, 12 digits give "Stampa UPC" and 13 give "Stampa EAN-13".
        If TextBox1.Text.Length = 12 Then Button3.Text = "Stampa UPC" Else Button3.Text = "Stampa EAN-13"
    End Sub

    Private Sub riempicampidamerce2()
        ' The internal code chosen in ComboBox5 is in TextBox2 with RadioButton2 checked, so the
        ' article is looked up by it.
        riempicampidamerce3()
    End Sub

    Private Sub provabottone()
        ' The sale needs a warehouse and a code; Vendi asks for the quantity when it is 0.
        If ComboBox1.Enabled And ComboBox1.Text <> "" And (TextBox1.Text.TrimEnd(" ") <> "" Or TextBox2.Text <> "") Then
            Button1.Enabled = True
        Else
            Button1.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Quantity and date become editable only after a code has been looked up.
    ''' </summary>
    Private Sub attivasecondostep()
        TextBox13.Enabled = True
        DateTimePicker1.Enabled = True
    End Sub

    ''' <summary>
    ''' Clears the article fields after a sale, keeping the list of sales and its totals.
    ''' </summary>
    Private Sub canc()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox7.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
        ' The quantity goes back to "0" rather than "", which Vendi also treats as not yet
        ' entered.
        TextBox13.Text = "0"
        TextBox14.Text = ""
        TextBox17.Text = ""
        TextBox19.Text = ""
        TextBox22.Text = ""
        TextBox23.Text = ""
        TextBox26.Text = ""
        TextBoxImg.Text = ""
        PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
        DataGridView2.Rows.Clear()
        CheckBox3.Checked = False
        ' The barcode mode is restored after both code boxes are already empty, so switching it
        ' starts no lookup.
        RadioButton1.Checked = True
        TextBox1.Focus()
        ' The sell button stays disabled until provabottone enables it after the next lookup.
        Button1.Enabled = False
    End Sub

    Private Sub sincronizza()
        ' The 'Ricerca On Line' table of the network: the sold quantity is taken off this shop's
        ' row for the barcode and identifier.
        If objConnection3.State = ConnectionState.Closed Then objConnection3.Open()
        ' The table name is built from IDRete. Qt is reduced by the sold quantity only on the row
        ' matching barcode, shop and identifier; if no row matches, the table is unchanged. The
        ' method reads TextBox13, TextBox1 and TextBox22, so it must run before canc clears them.
        Dim cmd As New MySql.Data.MySqlClient.MySqlCommand("UPDATE `TAB" & IDRete & "` SET `Qt`=`Qt`-@Qt, Data=@Data WHERE `CodBar`=@CodBar AND `NomeLocale`=@NomeLocale AND `MultiBC`=@MultiBC", objConnection3)
        cmd.Parameters.AddWithValue("@Qt", Int(TextBox13.Text))
        cmd.Parameters.AddWithValue("@Data", Date.Today)
        cmd.Parameters.AddWithValue("@CodBar", TextBox1.Text)
        cmd.Parameters.AddWithValue("@NomeLocale", NomeLocale)
        cmd.Parameters.AddWithValue("@MultiBC", TextBox22.Text)
        cmd.ExecuteNonQuery()
        If objConnection3.State = ConnectionState.Open Then objConnection3.Close()
    End Sub

    ''' <summary>
    ''' Writes the sales of the list to StoricoListaVendite under one new IDLista, as Carrello
    ''' does for its cart. Cells: 0 article ID, 1 description, 2 quantity, 3 price, 4 internal
    ''' code, 5 S/N, 6 VAT, 7 payment.
    ''' </summary>
    Private Sub SalvaListaVendite()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim idx As Integer = 0
        ' The list ID is 0 for an empty table and max(IDLista) + 1 otherwise; for example, a
        ' maximum of 41 gives 42 for every row of this list.
        If New OleDbCommand("SELECT count(*) FROM StoricoListaVendite", objConnection).ExecuteScalar() > 0 Then
            idx = New OleDbCommand("SELECT max(IDLista) FROM StoricoListaVendite", objConnection).ExecuteScalar() + 1
        End If
        For r As Integer = 0 To DataGridView1.Rows.Count - 1
            ' OleDb parameters are positional, so the AddWithValue order below must match the
            ' column list: the list ID, cells 0 to 6, today's date, then cell 7.
            Dim cmd As New OleDbCommand("INSERT INTO StoricoListaVendite (IDLista,IDMerce,Descrizione,Qta,PrezzoUnitario,CodiceInterno,CH,IVA,DataLista,ModPag) VALUES (?,?,?,?,?,?,?,?,?,?)", objConnection)
            cmd.Parameters.AddWithValue("?", idx)
            For c As Integer = 0 To 6
                ' Each cell is stored as text, and an empty cell (Nothing) becomes an empty
                ' string.
                cmd.Parameters.AddWithValue("?", Convert.ToString(DataGridView1.Item(c, r).Value))
            Next
            cmd.Parameters.AddWithValue("?", Date.Today)
            cmd.Parameters.AddWithValue("?", Convert.ToString(DataGridView1.Item(7, r).Value))
            cmd.ExecuteScalar()
        Next
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub
End Class
