' Fills the invoice form's lists and header fields from two OLE DB connections and keeps dependent
' controls enabled or disabled to match the user's choices. objConnection supplies customers,
' company data and saved header data, while objConnectionFTPA supplies the country, currency and
' 770 code tables. Most loaders open their connection if it is closed, count the rows first, read
' only when the count is positive and close the connection afterwards.
' CaricaDatiIntestazioneDatiSocietari leaves objConnection open, and CaricaDatiIntestazioneCP
' never opens it but closes it, so the second relies on the first having run. Both write to the
' same header controls, so whichever runs last decides what they show.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb

Partial Public Class FatturePR12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the same customer list in ComboBox67 and ComboBox68 and stores each customer's ID in
    ''' CLIENTE at the same index as its list item. A selected index in either combo therefore maps
    ''' straight to CLIENTE(index).
    ''' </summary>
    Private Sub riempicomboclienti()

        ' Clearing first lets the method be called again to refresh the list without duplicating
        ' entries.
        ComboBox67.Items.Clear()
        ComboBox68.Items.Clear()

        ' Opening an OLE DB connection that is already open throws, so it is opened only when
        ' closed.
        If objConnection.State = ConnectionState.Closed Then

            objConnection.Open()

        End If

        'Carica i clienti nella combobox
        Dim query As String
        Dim cmd As OleDbCommand
        Dim RDR As OleDbDataReader
        Dim num As Integer
        Dim i As Integer

        'Verifico che ci sia qualcosa nel database     
        query = "SELECT count(*) FROM Anagrafica"
        cmd = New OleDbCommand(query, objConnection)
        RDR = cmd.ExecuteReader()
        RDR.Read()
        num = RDR(0)
        RDR.Close()
        ' The form is made at the start (Principale calls TabFtPr12), so the customers added since
        ' then need room too.
        ReDim CLIENTE(num + 1)
        If num > 0 Then

            ' The ORDER BY fixes the order of the list items, and CLIENTE is filled in that same
            ' order.
            query = "SELECT ID,RagioneSociale,Cognome,Nome FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome"
            Dim cmd1 As New OleDbCommand(query, objConnection)
            Dim rdr1 As OleDbDataReader = cmd1.ExecuteReader()

            ' Reads exactly as many rows as the earlier count returned. With 3 customers, CLIENTE
            ' has slots 0 to 4 and slots 0 to 2 receive IDs.
            For i = 0 To num - 1
                rdr1.Read()
                ' A row with a RagioneSociale shows as "RagioneSociale (Cognome Nome)". A row
                ' without one shows only "Cognome Nome".
                If rdr1(1).ToString <> "" Then
                    ComboBox67.Items.Add(rdr1(1) & " (" & rdr1(2) & " " & rdr1(3) & ")")
                    ComboBox68.Items.Add(rdr1(1) & " (" & rdr1(2) & " " & rdr1(3) & ")")
                Else
                    ComboBox67.Items.Add(rdr1(2) & " " & rdr1(3))
                    ComboBox68.Items.Add(rdr1(2) & " " & rdr1(3))
                End If
                ' Column 0 is the ID. It lands at index i, the index of the item just added to
                ' both combos.
                CLIENTE(i) = rdr1(0)
            Next

            rdr1.Close()

        End If

        ' Closes the shared connection so the next loader finds it closed and opens it again.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

    ''' <summary>
    ''' Copies the first DatiFatture row into the header text boxes and derives the country code
    ''' shown in ComboBox2 and ComboBox3. When the table is empty, it warns the user and closes the
    ''' form instead.
    ''' </summary>
    Private Sub CaricaDatiIntestazioneDatiSocietari()

        If objConnection.State = ConnectionState.Closed Then

            objConnection.Open()

        End If

        'Carica i dati nelle textbox
        Dim query As String
        Dim cmd As OleDbCommand
        Dim num As Integer
        Dim rdr As OleDbDataReader


        ' Only the first row is used later, so the count serves only to tell an empty table apart.
        query = "SELECT count(*) FROM DatiFatture"
        cmd = New OleDbCommand(query, objConnection)
        rdr = cmd.ExecuteReader()
        rdr.Read()
        num = rdr(0)
        rdr.Close()

        'Carica i DatiFatture se ci sono
        If num > 0 Then

            query = "SELECT * FROM DatiFatture"
            Dim cmd1 As New OleDbCommand(query, objConnection)
            Dim rdr1 As OleDbDataReader = cmd1.ExecuteReader()
            rdr1.Read()

            ' TextBox12 always gets column 8. TextBox11 gets column 7, or column 8 as well when
            ' column 7 is empty.
            TextBox12.Text = rdr1(8).ToString
            If rdr1(7).ToString <> "" Then
                TextBox11.Text = rdr1(7).ToString
            Else
                TextBox11.Text = rdr1(8).ToString
            End If

            TextBox13.Text = rdr1(1).ToString
            TextBox23.Text = rdr1(2).ToString
            TextBox24.Text = rdr1(3).ToString
            TextBox25.Text = rdr1(4).ToString
            ' Column 5 is split at its last "(". For "Milano (MI)", TextBox26 gets "Milano " with
            ' its trailing space, and the block below puts "(MI)" in TextBox27.
            Try
                TextBox26.Text = rdr1(5).ToString.Substring(0, rdr1(5).ToString.LastIndexOf("("))
            Catch ex As Exception
                TextBox26.Text = rdr1(5).ToString
            End Try
            Try
                ' Takes exactly four characters starting at the "(". It throws, leaving TextBox27
                ' empty, when there is no "(" or fewer than four characters remain from it.
                TextBox27.Text = rdr1(5).ToString.Substring(rdr1(5).ToString.LastIndexOf("("), 4)
            Catch ex As Exception
                TextBox27.Text = ""
            End Try

            If objConnectionFTPA.State = ConnectionState.Closed Then

                objConnectionFTPA.Open()

            End If

            ' Turns the country name in column 6 into its code by searching the stato column. The
            ' same code is put in both country combos.
            Try
                query = "SELECT codice FROM ISO31661ALPHA2 WHERE stato=?"
                Dim cmd2 As New OleDbCommand(query, objConnectionFTPA)
                cmd2.Parameters.AddWithValue("@stato", rdr1(6).ToString)
                Dim rdr2 As OleDbDataReader = cmd2.ExecuteReader()
                rdr2.Read()

                ComboBox2.SelectedItem = rdr2(0).ToString


                ComboBox3.SelectedItem = rdr2(0).ToString

                rdr2.Close()
            Catch ex As Exception
                ComboBox2.SelectedItem = "IT"
                ComboBox3.SelectedItem = "IT"
            End Try

            ' Only the code-table connection is closed here. objConnection stays open for whatever
            ' runs next.
            If objConnectionFTPA.State = ConnectionState.Open Then

                objConnectionFTPA.Close()

            End If

            rdr1.Close()


        Else
            ' Without company data the form cannot go on, so the user is told to enter it and the
            ' form closes.
            MsgBox("Inserire i dati societari per poter continuare.", MsgBoxStyle.Critical)
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Copies the saved header row from FtPAIntestazioneCP into the form by column position, from 1
    ''' to 39 with column 20 skipped. Text columns go to text boxes, and "SI"/"NO" flags go to radio
    ''' buttons and check boxes. It queries objConnection without opening it, so the connection must
    ''' already be open, and it closes the connection at the end.
    ''' </summary>
    Private Sub CaricaDatiIntestazioneCP()

        'Carica i dati nelle textbox
        Dim query As String
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim num As Integer

        ' Any row count above zero loads the first row. Zero leaves the form untouched and shows
        ' only a warning.
        query = "SELECT count(*) FROM FtPAIntestazioneCP"
        cmd = New OleDbCommand(query, objConnection)
        rdr = cmd.ExecuteReader()
        rdr.Read()
        num = rdr(0)
        rdr.Close()

        If num > 0 Then

            query = "SELECT * FROM FtPAIntestazioneCP"
            Dim cmd1 As New OleDbCommand(query, objConnection)
            Dim rdr1 As OleDbDataReader = cmd1.ExecuteReader()
            rdr1.Read()

            ComboBox2.SelectedItem = rdr1(1).ToString
            TextBox11.Text = rdr1(2).ToString
            TextBox12.Text = rdr1(3).ToString

            Dim vdprev As String = rdr1(4).ToString

            ' Only the exact text "SI" selects RadioButton1. Any other value, including an empty
            ' one, selects RadioButton2, and that radio button's handler then switches which of
            ' TextBox13, TextBox14 and TextBox15 are editable.
            If vdprev = "SI" Then
                RadioButton1.Checked = True
            Else
                RadioButton2.Checked = True
            End If

            TextBox13.Text = rdr1(5).ToString
            TextBox14.Text = rdr1(6).ToString
            TextBox15.Text = rdr1(7).ToString
            TextBox16.Text = rdr1(8).ToString
            TextBox17.Text = rdr1(9).ToString
            TextBox18.Text = rdr1(10).ToString
            TextBox19.Text = rdr1(11).ToString
            TextBox20.Text = rdr1(12).ToString
            TextBox21.Text = rdr1(13).ToString
            ComboBox61.SelectedItem = rdr1(14).ToString
            TextBox23.Text = rdr1(15).ToString
            TextBox24.Text = rdr1(16).ToString
            TextBox25.Text = rdr1(17).ToString
            TextBox26.Text = rdr1(18).ToString
            TextBox27.Text = rdr1(19).ToString

            ' Setting Checked raises CheckBox4_CheckedChanged, which enables or disables Panel11
            ' to match the flag just loaded.
            If rdr1(21).ToString = "SI" Then
                CheckBox4.Checked = True
            Else
                CheckBox4.Checked = False
            End If

            TextBox28.Text = rdr1(22).ToString
            TextBox29.Text = rdr1(23).ToString
            TextBox30.Text = rdr1(24).ToString
            TextBox31.Text = rdr1(25).ToString
            TextBox32.Text = rdr1(26).ToString

            ' Loading CheckBox5 likewise switches Panel12 through its handler.
            If rdr1(27).ToString = "SI" Then
                CheckBox5.Checked = True
            Else
                CheckBox5.Checked = False
            End If

            TextBox34.Text = rdr1(28).ToString
            TextBox35.Text = rdr1(29).ToString

            ' Each of CheckBox6, CheckBox7 and CheckBox8 triggers CapitaleSocialeEnabled when set,
            ' so TextBox36 ends up editable only if at least one loaded flag is "SI".
            If rdr1(30).ToString = "SI" Then
                CheckBox6.Checked = True
            Else
                CheckBox6.Checked = False
            End If

            If rdr1(31).ToString = "SI" Then
                CheckBox7.Checked = True
            Else
                CheckBox7.Checked = False
            End If

            If rdr1(32).ToString = "SI" Then
                CheckBox8.Checked = True
            Else
                CheckBox8.Checked = False
            End If

            TextBox36.Text = rdr1(33).ToString
            ComboBox4.SelectedItem = rdr1(34).ToString
            ComboBox5.SelectedItem = rdr1(35).ToString
            TextBox37.Text = rdr1(36).ToString
            TextBox38.Text = rdr1(37).ToString
            TextBox39.Text = rdr1(38).ToString
            TextBox40.Text = rdr1(39).ToString

            rdr1.Close()

            MsgBox("Dati Caricati.", MsgBoxStyle.Information)

        Else
            MsgBox("Non risultano savati Dati di intestazione del Cedente Prestatore.", MsgBoxStyle.Exclamation)
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

    ''' <summary>
    ''' Fills the two series lists with fixed codes: eleven entries in ComboBox66 and six in
    ''' ComboBox69, each starting with a blank entry.
    ''' </summary>
    Private Sub riempicombonumerazione()

        ComboBox66.Items.Clear()
        ComboBox66.Items.Add(" ")
        ComboBox66.Items.Add("A")
        ComboBox66.Items.Add("B")
        ComboBox66.Items.Add("C")
        ComboBox66.Items.Add("D")
        ComboBox66.Items.Add("E")
        ComboBox66.Items.Add("PA")
        ComboBox66.Items.Add("PB")
        ComboBox66.Items.Add("PC")
        ComboBox66.Items.Add("PD")
        ComboBox66.Items.Add("PE")

        Try
            ' The caret position of the edit text is used as the item index. A value outside the
            ' list throws, and the catch selects index 0, the blank entry.
            ComboBox66.SelectedIndex = ComboBox66.SelectionStart
        Catch ex As Exception
            ComboBox66.SelectedIndex = 0
        End Try

        ComboBox69.Items.Clear()
        ComboBox69.Items.Add(" ")
        ComboBox69.Items.Add("A")
        ComboBox69.Items.Add("B")
        ComboBox69.Items.Add("C")
        ComboBox69.Items.Add("D")
        ComboBox69.Items.Add("PA")

        Try
            ComboBox69.SelectedIndex = ComboBox69.SelectionStart
        Catch ex As Exception
            ComboBox69.SelectedIndex = 0
        End Try

    End Sub

    ''' <summary>
    ''' Both VAT nature lists get the same six entries. Items are appended without clearing, so a
    ''' second call would list every entry twice.
    ''' </summary>
    Private Sub RiempiComboboxNatura()

        ComboBox62.Items.Add("N1 escluse ex art. 15")
        ComboBox62.Items.Add("N2 non soggette")
        ComboBox62.Items.Add("N3 non imponibili")
        ComboBox62.Items.Add("N4 esenti")
        ComboBox62.Items.Add("N5 regime del margine")
        ComboBox62.Items.Add("N6 inversione contabile")

        ComboBox63.Items.Add("N1 escluse ex art. 15")
        ComboBox63.Items.Add("N2 non soggette")
        ComboBox63.Items.Add("N3 non imponibili")
        ComboBox63.Items.Add("N4 esenti")
        ComboBox63.Items.Add("N5 regime del margine")
        ComboBox63.Items.Add("N6 inversione contabile")

    End Sub

    ''' <summary>
    ''' Each entry begins with its code and is followed by a description. The list is fixed in code,
    ''' and the order added is the order shown.
    ''' </summary>
    Private Sub RiempiCombobox16()

        ComboBox16.Items.Add("TC01 avvocati e procuratori legali")
        ComboBox16.Items.Add("TC02 Dottori commercialisti")
        ComboBox16.Items.Add("TC03 Geometri")
        ComboBox16.Items.Add("TC04 Ingegneri e architetti lib. prof.")
        ComboBox16.Items.Add("TC05 Cassa nazionale del notariato")
        ComboBox16.Items.Add("TC06 Ragionieri e periti commerciali")
        ComboBox16.Items.Add("TC07 ENASARCO")
        ComboBox16.Items.Add("TC08 ENPACL")
        ComboBox16.Items.Add("TC09 ENPAM")
        ComboBox16.Items.Add("TC10 ENPAF")
        ComboBox16.Items.Add("TC11 ENPAV")
        ComboBox16.Items.Add("TC12 ENPAIA")
        ComboBox16.Items.Add("TC13 Imprese spedizione e agenzie marittime")
        ComboBox16.Items.Add("TC14 INPGI")
        ComboBox16.Items.Add("TC15 ONAOSI")
        ComboBox16.Items.Add("TC16 CASAGIT")
        ComboBox16.Items.Add("TC17 EPPI")
        ComboBox16.Items.Add("TC18 EPAP")
        ComboBox16.Items.Add("TC19 ENPAB")
        ComboBox16.Items.Add("TC20 ENPAPI")
        ComboBox16.Items.Add("TC21 ENPAP")
        ComboBox16.Items.Add("TC22 INPS")

    End Sub

    ''' <summary>
    ''' ComboBox61 gets this fixed list. CaricaDatiIntestazioneCP later selects an entry in it by
    ''' the full stored text.
    ''' </summary>
    Private Sub RiempiCombobox61()

        ComboBox61.Items.Add("RF01 Ordinario")
        ComboBox61.Items.Add("RF02 Contribuenti minimi")
        ComboBox61.Items.Add("RF03 Nuove iniziative produttive")
        ComboBox61.Items.Add("RF04 Agricoltura e attività connesse e pesca")
        ComboBox61.Items.Add("RF05 Vendita sali e tabacchi")
        ComboBox61.Items.Add("RF06 Commercio fiammiferi")
        ComboBox61.Items.Add("RF07 Editoria")
        ComboBox61.Items.Add("RF08 Gestione servizi telefonia pubblica")
        ComboBox61.Items.Add("RF09 Rivendita documenti di trasporto pubblico e di sosta")
        ComboBox61.Items.Add("RF10 Intrattenimenti, giochi e altre attività di cui alla tariffa allegata al DPR 640/72")
        ComboBox61.Items.Add("RF11 Agenzie viaggi e turismo")
        ComboBox61.Items.Add("RF12 Agriturismo")
        ComboBox61.Items.Add("RF13 Vendite a domicilio")
        ComboBox61.Items.Add("RF14 Rivendita beni usati, oggetti d’arte, d’antiquariato o da collezione")
        ComboBox61.Items.Add("RF15 Agenzie di vendite all’asta di oggetti d’arte, antiquariato o da collezione")
        ComboBox61.Items.Add("RF16 IVA per cassa P.A.")
        ComboBox61.Items.Add("RF17 IVA per cassa")
        ComboBox61.Items.Add("RF18 Altro")
        ComboBox61.Items.Add("RF19 Regime forfettario")

    End Sub

    ''' <summary>
    ''' Fixed list of payment methods for ComboBox31, each given as a code followed by a
    ''' description.
    ''' </summary>
    Private Sub RiempiCombobox31()

        ComboBox31.Items.Add("MP01 contanti")
        ComboBox31.Items.Add("MP02 assegno")
        ComboBox31.Items.Add("MP03 assegno circolare")
        ComboBox31.Items.Add("MP04 contanti presso Tesoreria")
        ComboBox31.Items.Add("MP05 bonifico")
        ComboBox31.Items.Add("MP06 vaglia cambiario")
        ComboBox31.Items.Add("MP07 bollettino bancario")
        ComboBox31.Items.Add("MP08 carta di pagamento")
        ComboBox31.Items.Add("MP09 RID")
        ComboBox31.Items.Add("MP10 RID utenza")
        ComboBox31.Items.Add("MP11 RID veloce")
        ComboBox31.Items.Add("MP12 RIBA")
        ComboBox31.Items.Add("MP13 MAV")
        ComboBox31.Items.Add("MP14 quietanza erario")
        ComboBox31.Items.Add("MP15 giorconto su conti di contabilità speciale")
        ComboBox31.Items.Add("MP16 domiciliazione bancaria")
        ComboBox31.Items.Add("MP17 domiciliazione postale")
        ComboBox31.Items.Add("MP18 bollettino di c/c postale")
        ComboBox31.Items.Add("MP19 SEPA Direct Debit")
        ComboBox31.Items.Add("MP20 SEPA Direct Debit CORE")
        ComboBox31.Items.Add("MP21 SEPA Direct Debit B2B")

    End Sub

    ''' <summary>
    ''' Loads every CODICE from Modello770S into ComboBox14 using the same count-then-read pattern
    ''' on the code-table connection. The list is not cleared first.
    ''' </summary>
    Private Sub Riempicombobox14()

        If objConnectionFTPA.State = ConnectionState.Closed Then

            objConnectionFTPA.Open()

        End If

        Dim query As String
        Dim cmd As OleDbCommand
        Dim RDR As OleDbDataReader
        Dim num As Integer
        Dim i As Integer

        'Verifico che ci sia qualcosa nel database     
        query = "SELECT count(*) FROM Modello770S"
        cmd = New OleDbCommand(query, objConnectionFTPA)
        RDR = cmd.ExecuteReader()
        RDR.Read()
        num = RDR(0)
        RDR.Close()
        If num > 0 Then

            query = "SELECT CODICE FROM Modello770S"
            Dim cmd1 As New OleDbCommand(query, objConnectionFTPA)
            Dim rdr1 As OleDbDataReader = cmd1.ExecuteReader()

            For i = 0 To num - 1
                rdr1.Read()
                ComboBox14.Items.Add(rdr1(0).ToString)
            Next

            rdr1.Close()

        End If

        If objConnectionFTPA.State = ConnectionState.Open Then

            objConnectionFTPA.Close()

        End If

    End Sub

    ''' <summary>
    ''' Loads the currency codes into ComboBox12. Choosing one makes ComboBox12_SelectedIndexChanged
    ''' look up the currency name.
    ''' </summary>
    Private Sub RiempiComboDivisa()

        If objConnectionFTPA.State = ConnectionState.Closed Then

            objConnectionFTPA.Open()

        End If

        Dim query As String
        Dim cmd As OleDbCommand
        Dim RDR As OleDbDataReader
        Dim num As Integer
        Dim i As Integer

        'Verifico che ci sia qualcosa nel database     
        query = "SELECT count(*) FROM ISO4217ALPHA3"
        cmd = New OleDbCommand(query, objConnectionFTPA)
        RDR = cmd.ExecuteReader()
        RDR.Read()
        num = RDR(0)
        RDR.Close()
        If num > 0 Then

            query = "SELECT codice FROM ISO4217ALPHA3"
            Dim cmd1 As New OleDbCommand(query, objConnectionFTPA)
            Dim rdr1 As OleDbDataReader = cmd1.ExecuteReader()

            For i = 0 To num - 1
                rdr1.Read()
                ComboBox12.Items.Add(rdr1(0).ToString)
            Next

            rdr1.Close()

        End If

        If objConnectionFTPA.State = ConnectionState.Open Then

            objConnectionFTPA.Close()

        End If

    End Sub

    ''' <summary>
    ''' Loads the same list of country codes into ten combos in one pass, in the order the table
    ''' returns them. ComboBox2 and ComboBox3 need these items before the header loaders assign
    ''' country codes to them.
    ''' </summary>
    Private Sub RiempiComboIDPaese()

        If objConnectionFTPA.State = ConnectionState.Closed Then

            objConnectionFTPA.Open()

        End If

        Dim query As String
        Dim cmd As OleDbCommand
        Dim RDR As OleDbDataReader
        Dim num As Integer
        Dim i As Integer

        'Verifico che ci sia qualcosa nel database     
        query = "SELECT count(*) FROM ISO31661ALPHA2"
        cmd = New OleDbCommand(query, objConnectionFTPA)
        RDR = cmd.ExecuteReader()
        RDR.Read()
        num = RDR(0)
        RDR.Close()
        If num > 0 Then

            query = "SELECT codice FROM ISO31661ALPHA2"
            Dim cmd1 As New OleDbCommand(query, objConnectionFTPA)
            Dim rdr1 As OleDbDataReader = cmd1.ExecuteReader()

            For i = 0 To num - 1
                rdr1.Read()
                ComboBox1.Items.Add(rdr1(0).ToString)
                ComboBox2.Items.Add(rdr1(0).ToString)
                ComboBox3.Items.Add(rdr1(0).ToString)
                ComboBox6.Items.Add(rdr1(0).ToString)
                ComboBox7.Items.Add(rdr1(0).ToString)
                ComboBox8.Items.Add(rdr1(0).ToString)
                ComboBox9.Items.Add(rdr1(0).ToString)
                ComboBox17.Items.Add(rdr1(0).ToString)
                ComboBox65.Items.Add(rdr1(0).ToString)
                ComboBox34.Items.Add(rdr1(0).ToString)
            Next

            rdr1.Close()

        End If

        If objConnectionFTPA.State = ConnectionState.Open Then

            objConnectionFTPA.Close()

        End If

    End Sub

    ''' <summary>
    ''' Returns the Valuta text for a currency code, or an empty string when no row has that code.
    ''' With no As clause the return type is Object, and callers assign it to a Text property.
    ''' </summary>
    Public Function RicavaValuta(codice As String)

        Dim query As String
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim num As Integer
        Dim sigla As String = ""

        ' Opens and closes the code-table connection itself, so it can be called from event
        ' handlers at any time when that connection is closed.
        If objConnectionFTPA.State = ConnectionState.Closed Then

            objConnectionFTPA.Open()

        End If

        query = "SELECT count(*) FROM ISO4217ALPHA3 WHERE Codice=?"
        cmd = New OleDbCommand(query, objConnectionFTPA)
        ' OLE DB binds "?" placeholders by position, so the parameter name is ignored. A second
        ' command is built because each command carries its own parameter list.
        cmd.Parameters.AddWithValue("@codice", codice)
        rdr = cmd.ExecuteReader()
        rdr.Read()
        num = rdr(0)
        rdr.Close()

        If num > 0 Then

            query = "SELECT Valuta FROM ISO4217ALPHA3 WHERE Codice=?"
            Dim cmd1 As New OleDbCommand(query, objConnectionFTPA)
            cmd1.Parameters.AddWithValue("@codice", codice)
            Dim rdr1 As OleDbDataReader = cmd1.ExecuteReader()

            rdr1.Read()
            sigla = rdr1(0).ToString
            rdr1.Close()

        End If

        If objConnectionFTPA.State = ConnectionState.Open Then

            objConnectionFTPA.Close()

        End If


        Return sigla

    End Function

    ''' <summary>
    ''' Does the reverse of the name-to-code lookup in CaricaDatiIntestazioneDatiSocietari: given a
    ''' country code, it returns the country name from the stato column, or an empty string if the
    ''' code is not found.
    ''' </summary>
    Public Function RicavaPaese(codice As String)

        'Passa il codice idpaese ricava il nome dello stato
        Dim query As String
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim num As Integer
        Dim sigla As String = ""

        If objConnectionFTPA.State = ConnectionState.Closed Then

            objConnectionFTPA.Open()

        End If

        query = "SELECT count(*) FROM ISO31661ALPHA2 WHERE codice=?"
        cmd = New OleDbCommand(query, objConnectionFTPA)
        cmd.Parameters.AddWithValue("@codice", codice)
        rdr = cmd.ExecuteReader()
        rdr.Read()
        num = rdr(0)
        rdr.Close()

        If num > 0 Then

            query = "SELECT stato FROM ISO31661ALPHA2 WHERE codice=?"
            Dim cmd1 As New OleDbCommand(query, objConnectionFTPA)
            cmd1.Parameters.AddWithValue("@codice", codice)
            Dim rdr1 As OleDbDataReader = cmd1.ExecuteReader()


            rdr1.Read()
            sigla = rdr1(0).ToString
            rdr1.Close()

        End If

        If objConnectionFTPA.State = ConnectionState.Open Then

            objConnectionFTPA.Close()

        End If


        Return sigla

    End Function

    Private Sub ComboBox1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress


        ' The typed character is passed through Maius by its character code. The String result is
        ' narrowed back to a Char by implicit conversion, which replaces the key the combo
        ' receives.
        e.KeyChar = Convert.ToChar(Maius(Asc(e.KeyChar))).ToString
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged

        VARCombobox1 = ComboBox1.Text
        ' Shows the country name for the selected code. An unknown code leaves TextBox1 empty.
        TextBox1.Text = RicavaPaese(ComboBox1.Text)

    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged

        ' Unchecking the other radio button also raises this event, so the enabling is done only
        ' for the button that became checked. RadioButton2 makes TextBox14 and TextBox15 editable
        ' in place of TextBox13.
        If RadioButton2.Checked = True Then

            TextBox13.Enabled = False
            TextBox14.Enabled = True
            TextBox15.Enabled = True

        End If

    End Sub

    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged

        ' The mirror of RadioButton2: only TextBox13 becomes editable.
        If RadioButton1.Checked = True Then

            TextBox13.Enabled = True
            TextBox14.Enabled = False
            TextBox15.Enabled = False

        End If

    End Sub

    Private Sub ComboBox3_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.KeyChar = Convert.ToChar(Maius(Asc(e.KeyChar))).ToString
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox3.SelectedIndexChanged

        VARCombobox3 = ComboBox3.Text

        ' TextBox27, which holds the "(XX)" part split out of the company address, stays editable
        ' only while the country text is exactly "IT".
        If ComboBox3.Text <> "IT" Then
            TextBox27.Enabled = False
        Else
            TextBox27.Enabled = True
        End If

    End Sub

    Private Sub Panel1_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint

    End Sub

    Private Sub CheckBox4_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox4.CheckedChanged

        ' Each CheckedChanged handler from here to the end of the class ties a check box to one
        ' panel or field, enabling it while the box is checked.
        If CheckBox4.Checked = True Then
            Panel11.Enabled = True
        Else
            Panel11.Enabled = False
        End If

    End Sub

    Private Sub CheckBox8_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox8.CheckedChanged

        ' CheckBox8 controls ComboBox4 on its own and also shares control of TextBox36 with
        ' CheckBox6 and CheckBox7.
        CapitaleSocialeEnabled()

        If CheckBox8.Checked = True Then
            ComboBox4.Enabled = True
        Else
            ComboBox4.Enabled = False
        End If

    End Sub

    Private Sub CheckBox7_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox7.CheckedChanged

        CapitaleSocialeEnabled()

    End Sub

    Private Sub CheckBox6_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox6.CheckedChanged

        CapitaleSocialeEnabled()

    End Sub

    Private Sub CapitaleSocialeEnabled()

        ' TextBox36 is editable while at least one of the three boxes is checked, and disabled
        ' only when all three are clear.
        If CheckBox6.Checked = True Or CheckBox7.Checked = True Or CheckBox8.Checked = True Then
            TextBox36.Enabled = True
        Else
            TextBox36.Enabled = False
        End If

    End Sub

    Private Sub CheckBox5_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox5.CheckedChanged

        If CheckBox5.Checked = True Then
            Panel12.Enabled = True
        Else
            Panel12.Enabled = False
        End If

    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged

        If CheckBox1.Checked = True Then
            Panel13.Enabled = True
        Else
            Panel13.Enabled = False
        End If

    End Sub


    Private Sub CheckBox3_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox3.CheckedChanged

        If CheckBox3.Checked = True Then
            Panel16.Enabled = True
        Else
            Panel16.Enabled = False
        End If

    End Sub

    Private Sub ComboBox12_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox12.KeyPress

        e.KeyChar = Convert.ToChar(Maius(Asc(e.KeyChar))).ToString

    End Sub

    Private Sub ComboBox12_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox12.SelectedIndexChanged

        ' Fills TextBox73 with the currency name for the chosen code, or an empty string when the
        ' code is not found.
        TextBox73.Text = RicavaValuta(ComboBox12.Text)

    End Sub

    Private Sub Panel19_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Panel19.Paint

    End Sub

    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged

        If CheckBox2.Checked = True Then
            Panel20.Enabled = True
        Else
            Panel20.Enabled = False
        End If

    End Sub

    Private Sub CheckBox9_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox9.CheckedChanged

        ' The check state is also written into TextBox80 as "SI" or "NO", the same flag text the
        ' saved header data uses. TextBox79 is editable only while the box is checked.
        If CheckBox9.Checked = True Then
            TextBox80.Text = "SI"
            TextBox79.Enabled = True
        Else
            TextBox80.Text = "NO"
            TextBox79.Enabled = False
        End If

    End Sub

    Private Sub CheckBox10_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox10.CheckedChanged

        If CheckBox10.Checked = True Then
            Panel21.Enabled = True
        Else
            Panel21.Enabled = False
        End If

    End Sub

    Private Sub CheckBox11_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox11.CheckedChanged

        If CheckBox11.Checked = True Then
            Panel22.Enabled = True
        Else
            Panel22.Enabled = False
        End If

    End Sub

    Private Sub CheckBox12_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox12.CheckedChanged

        ' Mirrors CheckBox12 into TextBox92 as "SI" or "NO", with no other control affected.
        If CheckBox12.Checked = True Then
            TextBox92.Text = "SI"
        Else
            TextBox92.Text = "NO"
        End If

    End Sub

End Class
