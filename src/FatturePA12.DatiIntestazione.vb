' Fills the drop-downs of the FatturePA12 form, loads saved data into its header fields, and
' enables or disables fields as checkboxes and radio buttons change. The shared connection
' objConnection serves the Anagrafica, DatiFatture and FtPAIntestazioneCP tables. The shared
' connection objConnectionFTPA serves the reference tables of country codes, currency codes and
' Modello770S codes. Each query method first counts the rows, then reads exactly that many rows
' with a second query, opening and closing connections by checking their State.
' CaricaDatiIntestazioneDatiSocietari leaves objConnection open, while CaricaDatiIntestazioneCP
' runs its queries on objConnection without opening it and closes it at the end.
Imports System
Imports Microsoft.VisualBasic
Imports System.Data

Partial Public Class FatturePA12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills ComboBox67 and ComboBox68 with the same customer labels, sorted by company name, then
    ''' surname, then name. Each customer's ID goes into CLIENTE at the same position, so item index
    ''' w of either combo maps to CLIENTE(w).
    ''' </summary>
    Private Sub riempicomboclienti()

        ' Clearing first keeps both lists aligned with CLIENTE, which is re-dimensioned below.
        ' Without it, a second call would append another set whose indexes no longer match the
        ' stored IDs.
        ComboBox67.Items.Clear()
        ComboBox68.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim objCommand As OleDb.OleDbCommand
        Dim objData As OleDb.OleDbDataReader


        Dim sql As String
        Dim conta As Integer

        ' The row count sizes both CLIENTE and the loop below, which calls Read exactly that many
        ' times instead of looping until Read returns False.
        sql = "SELECT count(*) FROM Anagrafica"
        objCommand = New OleDb.OleDbCommand(sql, objConnection)
        objData = objCommand.ExecuteReader()
        objData.Read()
        conta = objData(0)
        objData.Close()
        ' The form is made at the start (Principale calls TabFtPa12), so the customers added since
        ' then need room too.
        ReDim CLIENTE(conta + 1)


        ' With no customers, both lists stay empty and CLIENTE keeps only its two unfilled slots,
        ' 0 and 1.
        If conta > 0 Then
            Dim w As Integer
            sql = "SELECT ID,RagioneSociale,Cognome,Nome FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome"
            Dim objCommand2 As New OleDb.OleDbCommand(sql, objConnection)
            Dim objData2 As OleDb.OleDbDataReader = objCommand2.ExecuteReader()

            For w = 0 To conta - 1
                objData2.Read()

                ' A row with a company name shows as "company (surname name)": RagioneSociale
                ' "Alfa", Cognome "Beta" and Nome "Gamma" give "Alfa (Beta Gamma)". With an empty
                ' RagioneSociale the same row shows as "Beta Gamma".
                If objData2(1).ToString <> "" Then
                    ComboBox67.Items.Add(objData2(1) & " (" & objData2(2) & " " & objData2(3) & ")")
                    ComboBox68.Items.Add(objData2(1) & " (" & objData2(2) & " " & objData2(3) & ")")
                Else
                    ComboBox67.Items.Add(objData2(2) & " " & objData2(3))
                    ComboBox68.Items.Add(objData2(2) & " " & objData2(3))
                End If

                ' Column 0 is the ID; storing it at index w ties it to the item just added to both
                ' combos.
                CLIENTE(w) = objData2(0)
            Next w

            objData2.Close()

        End If

        ' The connection is closed here even if it was already open when the method started.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

    End Sub
    ''' <summary>
    ''' Copies a DatiFatture row into the header text boxes and selects its country code in
    ''' ComboBox2 and ComboBox3. With no row at all, it shows an error message and closes the form.
    ''' </summary>
    Private Sub CaricaDatiIntestazioneDatiSocietari()


        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim objCommand As OleDb.OleDbCommand
        Dim objData As OleDb.OleDbDataReader

        Dim sql As Object
        Dim conta As Integer

        ' The count only decides between loading and closing the form. The row loaded afterwards
        ' is the first one the reader returns, since the SELECT has no ORDER BY.
        sql = "SELECT count(*) FROM DatiFatture"
        objCommand = New OleDb.OleDbCommand(sql, objConnection)
        objData = objCommand.ExecuteReader()
        objData.Read()
        conta = objData(0)
        objData.Close()


        If conta > 0 Then


            sql = "SELECT * FROM DatiFatture"
            Dim objCommand2 As New OleDb.OleDbCommand(sql, objConnection)
            Dim objData2 As OleDb.OleDbDataReader = objCommand2.ExecuteReader()

            ' Read is not checked here because the count above guarantees at least one row.
            objData2.Read()

            ' TextBox11 prefers column 7 and falls back to column 8. For example, column 7 empty
            ' and column 8 "X" give "X" in both TextBox11 and TextBox12.
            TextBox12.Text = objData2(8).ToString
            If objData2(7).ToString <> "" Then
                TextBox11.Text = objData2(7).ToString
            Else
                TextBox11.Text = objData2(8).ToString
            End If

            TextBox13.Text = objData2(1).ToString
            TextBox23.Text = objData2(2).ToString
            TextBox24.Text = objData2(3).ToString
            TextBox25.Text = objData2(4).ToString
            Try
                ' Everything before the last "(" of column 5 goes to TextBox26, so "Roma (RM)"
                ' gives "Roma " with its trailing space. Without any "(", LastIndexOf returns -1,
                ' Substring throws, and the catch puts the whole value in the box.
                TextBox26.Text = objData2(5).ToString.Substring(0, objData2(5).ToString.LastIndexOf("("))
            Catch ex As Exception
                TextBox26.Text = objData2(5).ToString
            End Try
            Try
                ' The four characters starting at the last "(" go to TextBox27, so "Roma (RM)"
                ' gives "(RM)". With no "(", or fewer than four characters from it, Substring
                ' throws and the box is left empty.
                TextBox27.Text = objData2(5).ToString.Substring(objData2(5).ToString.LastIndexOf("("), 4)
            Catch ex As Exception
                TextBox27.Text = ""
            End Try

            ' The country lookup needs the reference connection; it is closed again before the
            ' DatiFatture reader is closed.
            If objConnectionFTPA.State = ConnectionState.Closed Then objConnectionFTPA.Open()

            Try

                ' Column 6 is matched against the stato column to find its code. Doubling each
                ' apostrophe keeps a value that contains one inside the SQL string literal.
                sql = "SELECT codice FROM ISO31661ALPHA2 WHERE stato='" + objData2(6).ToString.Replace("'", "''") + "'"
                Dim objCommand6 As New OleDb.OleDbCommand(sql, objConnectionFTPA)
                Dim objData6 As OleDb.OleDbDataReader = objCommand6.ExecuteReader()
                ' When no stato equals the value, Read returns False, reading objData6(0) throws,
                ' and the catch selects "IT" in both combos.
                objData6.Read()

                ' ComboBox2 and ComboBox3 are lists that RiempiComboIDPaese fills with these
                ' codes. When ComboBox3's selection changes, ComboBox3_SelectedIndexChanged runs
                ' and enables TextBox27 only for "IT".
                ComboBox2.SelectedItem = objData6(0).ToString
                ComboBox3.SelectedItem = objData6(0).ToString
                objData6.Close()

            Catch ex As Exception

                ComboBox2.SelectedItem = "IT"
                ComboBox3.SelectedItem = "IT"

            End Try


            If objConnectionFTPA.State = ConnectionState.Open Then objConnectionFTPA.Close()
            objData2.Close()

        Else

            ' On this path objConnection stays open too, since the method never closes it.
            MsgBox("Inserire i dati societari per poter continuare.", MsgBoxStyle.Critical, Nothing)
            Me.Close()

        End If


    End Sub
    ''' <summary>
    ''' Restores the first FtPAIntestazioneCP row into the form, column by column in a fixed order,
    ''' and confirms with a message; with no row it only shows a warning. Columns 0 and 20 are not
    ''' read. The queries run on objConnection without opening it, so it must already be open when
    ''' this is called.
    ''' </summary>
    Private Sub CaricaDatiIntestazioneCP()

        Dim objCommand As OleDb.OleDbCommand
        Dim objData As OleDb.OleDbDataReader

        Dim sql As Object
        Dim conta As Integer

        ' As in the other loaders, the count decides whether a row is read. The second SELECT has
        ' no ORDER BY, so the row loaded is the first one returned.
        sql = "SELECT count(*) FROM FtPAIntestazioneCP"
        objCommand = New OleDb.OleDbCommand(sql, objConnection)
        objData = objCommand.ExecuteReader()
        objData.Read()
        conta = objData(0)
        objData.Close()

        If conta > 0 Then

            sql = "SELECT * FROM FtPAIntestazioneCP"
            Dim objCommand2 As New OleDb.OleDbCommand(sql, objConnection)
            Dim objData2 As OleDb.OleDbDataReader = objCommand2.ExecuteReader()


            objData2.Read()

            ' ComboBox2 holds the country codes added by RiempiComboIDPaese, so column 1 is
            ' compared with those codes.
            ComboBox2.SelectedItem = objData2(1).ToString
            ' TextBox11, TextBox12, TextBox13 and TextBox23 to TextBox27 are also written by
            ' CaricaDatiIntestazioneDatiSocietari, so whichever loader runs last decides their
            ' content.
            TextBox11.Text = objData2(2).ToString
            TextBox12.Text = objData2(3).ToString

            ' Only the exact text "SI" chooses RadioButton1; any other value, empty included,
            ' chooses RadioButton2. Their CheckedChanged handlers then make either TextBox13 or
            ' the pair TextBox14 and TextBox15 editable.
            Dim VARSINO As String = objData2(4).ToString
            If VARSINO = "SI" Then
                RadioButton1.Checked = True
            Else
                RadioButton2.Checked = True
            End If

            TextBox13.Text = objData2(5).ToString
            TextBox14.Text = objData2(6).ToString
            TextBox15.Text = objData2(7).ToString
            TextBox16.Text = objData2(8).ToString
            TextBox17.Text = objData2(9).ToString
            TextBox18.Text = objData2(10).ToString
            TextBox19.Text = objData2(11).ToString
            TextBox20.Text = objData2(12).ToString
            TextBox21.Text = objData2(13).ToString
            ' To match an item, column 14 has to equal a whole RF entry as RiempiCombobox61 adds
            ' it, description included, such as "RF01 Ordinario".
            ComboBox61.SelectedItem = objData2(14).ToString
            TextBox23.Text = objData2(15).ToString
            TextBox24.Text = objData2(16).ToString
            TextBox25.Text = objData2(17).ToString
            TextBox26.Text = objData2(18).ToString
            TextBox27.Text = objData2(19).ToString


            ' Each flag column counts as set only when it is exactly "SI". CheckBox4 drives
            ' Panel11 through its CheckedChanged handler, which does not run when the box already
            ' has the value being assigned.
            If objData2(21).ToString = "SI" Then
                CheckBox4.Checked = True
            Else
                CheckBox4.Checked = False
            End If

            TextBox28.Text = objData2(22).ToString

            TextBox29.Text = objData2(23).ToString
            TextBox30.Text = objData2(24).ToString
            TextBox31.Text = objData2(25).ToString
            TextBox32.Text = objData2(26).ToString

            ' CheckBox5 controls Panel12 through its handler in the same way.
            If objData2(27).ToString = "SI" Then
                CheckBox5.Checked = True
            Else
                CheckBox5.Checked = False
            End If

            TextBox34.Text = objData2(28).ToString
            TextBox35.Text = objData2(29).ToString

            ' CheckBox6, CheckBox7 and CheckBox8 together decide, through CapitaleSocialeEnabled,
            ' whether TextBox36 is editable; TextBox36 is filled from column 33 below.
            If objData2(30).ToString = "SI" Then
                CheckBox6.Checked = True
            Else
                CheckBox6.Checked = False
            End If

            If objData2(31).ToString = "SI" Then
                CheckBox7.Checked = True
            Else
                CheckBox7.Checked = False
            End If

            If objData2(32).ToString = "SI" Then
                CheckBox8.Checked = True
            Else
                CheckBox8.Checked = False
            End If

            TextBox36.Text = objData2(33).ToString

            ComboBox4.SelectedItem = objData2(34).ToString
            ComboBox5.SelectedItem = objData2(35).ToString

            TextBox37.Text = objData2(36).ToString
            TextBox38.Text = objData2(37).ToString
            TextBox39.Text = objData2(38).ToString
            TextBox40.Text = objData2(39).ToString

            objData2.Close()

            MsgBox("Dati Caricati.", MsgBoxStyle.Information, Nothing)


        Else

            ' A missing saved header only produces a warning and the form stays open, unlike a
            ' missing DatiFatture row.
            MsgBox("Non risultano savati Dati di intestazione del Cedente Prestatore.", MsgBoxStyle.Exclamation, Nothing)

        End If


        ' objConnection is closed whether or not a row was found.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()


    End Sub


    ''' <summary>
    ''' Rebuilds two fixed lists of numbering entries: eleven in ComboBox66 and six in ComboBox69,
    ''' each starting with a single space.
    ''' </summary>
    Private Sub riempicombonumerazione()


        'numerazione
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
            ' SelectionStart is the caret position in the edit text, used here as an item index. A
            ' caret at 0 selects the space entry, and a caret at 3 selects "C". A value past the
            ' last item makes SelectedIndex throw, and the catch selects the first entry.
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
            ' ComboBox69 has indexes 0 to 5 only, so a caret at 6 or beyond falls back to index 0.
            ComboBox69.SelectedIndex = ComboBox69.SelectionStart
        Catch ex As Exception
            ComboBox69.SelectedIndex = 0
        End Try


    End Sub
    ''' <summary>
    ''' Appends the same six N1 to N6 entries to both ComboBox62 and ComboBox63 without clearing
    ''' them, so each further call adds the set again.
    ''' </summary>
    Private Sub RiempiComboboxNatura()

        'natura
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
    ''' Appends 22 entries, TC01 to TC22, each code followed by its description. The list is not
    ''' cleared first.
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
    ''' Appends 19 entries, RF01 to RF19. CaricaDatiIntestazioneCP's column 14 must equal one of
    ''' these texts to be matched.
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
    ''' Appends 21 entries, MP01 to MP21, without clearing ComboBox31 first.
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
    ''' Adds every CODICE of Modello770S to ComboBox14 in the order the database returns them. The
    ''' rows are counted first to know how many Reads to make, and the list is not cleared.
    ''' </summary>
    Private Sub Riempicombobox14()

        If objConnectionFTPA.State = ConnectionState.Closed Then objConnectionFTPA.Open()

        Dim objCommand10 As OleDb.OleDbCommand
        Dim objData10 As OleDb.OleDbDataReader

        Dim sql10 As Object
        Dim conta As Integer

        sql10 = "SELECT count(*) FROM Modello770S"
        objCommand10 = New OleDb.OleDbCommand(sql10, objConnectionFTPA)
        objData10 = objCommand10.ExecuteReader()
        objData10.Read()
        conta = objData10(0)
        objData10.Close()

        If conta > 0 Then

            sql10 = "SELECT CODICE FROM Modello770S"
            Dim objCommand12 As New OleDb.OleDbCommand(sql10, objConnectionFTPA)
            Dim objData12 As OleDb.OleDbDataReader = objCommand12.ExecuteReader()


            Dim w As Integer

            For w = 0 To conta - 1
                objData12.Read()
                ComboBox14.Items.Add(objData12(0).ToString)
            Next

            objData12.Close()

        End If

        If objConnectionFTPA.State = ConnectionState.Open Then objConnectionFTPA.Close()

    End Sub

    ''' <summary>
    ''' Adds every code of ISO4217ALPHA3 to ComboBox12. Choosing one later shows its Valuta text in
    ''' TextBox73 through RicavaValuta.
    ''' </summary>
    Private Sub RiempiComboDivisa()

        If objConnectionFTPA.State = ConnectionState.Closed Then objConnectionFTPA.Open()

        Dim objCommand10 As OleDb.OleDbCommand
        Dim objData10 As OleDb.OleDbDataReader

        Dim sql10 As Object
        Dim conta As Integer

        sql10 = "SELECT count(*) FROM ISO4217ALPHA3"
        objCommand10 = New OleDb.OleDbCommand(sql10, objConnectionFTPA)
        objData10 = objCommand10.ExecuteReader()
        objData10.Read()
        conta = objData10(0)
        objData10.Close()

        If conta > 0 Then
            sql10 = "SELECT codice FROM ISO4217ALPHA3"
            Dim objCommand12 As New OleDb.OleDbCommand(sql10, objConnectionFTPA)
            Dim objData12 As OleDb.OleDbDataReader = objCommand12.ExecuteReader()


            Dim w As Integer

            For w = 0 To conta - 1
                objData12.Read()
                ComboBox12.Items.Add(objData12(0).ToString)
            Next

            objData12.Close()

        End If

        If objConnectionFTPA.State = ConnectionState.Open Then objConnectionFTPA.Close()

    End Sub

    ''' <summary>
    ''' Adds each country code of ISO31661ALPHA2 to ten combos in the same order. ComboBox2 and
    ''' ComboBox3 are where the loaders later select codes, and ComboBox1's selection is resolved to
    ''' a stato name by RicavaPaese.
    ''' </summary>
    Private Sub RiempiComboIDPaese()

        If objConnectionFTPA.State = ConnectionState.Closed Then objConnectionFTPA.Open()

        Dim objCommand10 As OleDb.OleDbCommand
        Dim objData10 As OleDb.OleDbDataReader

        Dim sql10 As Object
        Dim conta As Integer

        sql10 = "SELECT count(*) FROM ISO31661ALPHA2"
        objCommand10 = New OleDb.OleDbCommand(sql10, objConnectionFTPA)
        objData10 = objCommand10.ExecuteReader()
        objData10.Read()
        conta = objData10(0)
        objData10.Close()

        If conta > 0 Then
            sql10 = "SELECT codice FROM ISO31661ALPHA2"
            Dim objCommand12 As New OleDb.OleDbCommand(sql10, objConnectionFTPA)
            Dim objData12 As OleDb.OleDbDataReader = objCommand12.ExecuteReader()


            Dim w As Integer

            For w = 0 To conta - 1
                objData12.Read()
                ComboBox1.Items.Add(objData12(0).ToString)
                ComboBox2.Items.Add(objData12(0).ToString)
                ComboBox3.Items.Add(objData12(0).ToString)
                ComboBox6.Items.Add(objData12(0).ToString)
                ComboBox7.Items.Add(objData12(0).ToString)
                ComboBox8.Items.Add(objData12(0).ToString)
                ComboBox9.Items.Add(objData12(0).ToString)
                ComboBox17.Items.Add(objData12(0).ToString)
                ComboBox65.Items.Add(objData12(0).ToString)
                ComboBox34.Items.Add(objData12(0).ToString)
            Next

            objData12.Close()

        End If

        If objConnectionFTPA.State = ConnectionState.Open Then objConnectionFTPA.Close()

    End Sub
    ''' <summary>
    ''' Returns the Valuta text for a currency code, or an empty string when the code is not in
    ''' ISO4217ALPHA3, such as an empty or partly typed code. No As clause is given, so the declared
    ''' return type is Object, but the value returned is always a String.
    ''' </summary>
    Public Function RicavaValuta(ByVal codice As String)


        Dim objCommand6 As OleDb.OleDbCommand
        Dim objData6 As OleDb.OleDbDataReader
        Dim sql2 As Object
        Dim valuta As String = ""
        If objConnectionFTPA.State = ConnectionState.Closed Then objConnectionFTPA.Open()

        Dim conta As Integer
        sql2 = "SELECT count(*) FROM ISO4217ALPHA3 WHERE Codice=?"
        objCommand6 = New OleDb.OleDbCommand(sql2, objConnectionFTPA)
        ' OleDb binds parameters by position to the ? placeholders, so the name "@codice" plays no
        ' part in the match.
        objCommand6.Parameters.AddWithValue("@codice", codice)
        objData6 = objCommand6.ExecuteReader()
        objData6.Read()
        conta = objData6(0)
        objData6.Close()
        ' The count check keeps the second reader from being read on an empty result, where
        ' indexing it would throw.
        If conta > 0 Then

            sql2 = "SELECT Valuta FROM ISO4217ALPHA3 WHERE Codice=?"
            Dim objCommand5 As New OleDb.OleDbCommand(sql2, objConnectionFTPA)
            objCommand5.Parameters.AddWithValue("@codice", codice)
            Dim objData5 As OleDb.OleDbDataReader = objCommand5.ExecuteReader()
            objData5.Read()
            valuta = objData5(0).ToString
            objData5.Close()

        End If

        ' The reference connection is closed on return even if it was already open on entry.
        If objConnectionFTPA.State = ConnectionState.Open Then objConnectionFTPA.Close()
        Return valuta
    End Function
    ''' <summary>
    ''' Works like RicavaValuta on ISO31661ALPHA2: it returns the stato for a code, or an empty
    ''' string when the code is absent.
    ''' </summary>
    Public Function RicavaPaese(ByVal codice As String)


        Dim objCommand6 As OleDb.OleDbCommand
        Dim objData6 As OleDb.OleDbDataReader
        Dim sql2 As Object
        Dim paese As String = ""
        If objConnectionFTPA.State = ConnectionState.Closed Then objConnectionFTPA.Open()

        Dim conta As Integer
        sql2 = "SELECT count(*) FROM ISO31661ALPHA2 WHERE codice=?"
        objCommand6 = New OleDb.OleDbCommand(sql2, objConnectionFTPA)
        objCommand6.Parameters.AddWithValue("@codice", codice)
        objData6 = objCommand6.ExecuteReader()
        objData6.Read()
        conta = objData6(0)
        objData6.Close()
        If conta > 0 Then

            sql2 = "SELECT stato FROM ISO31661ALPHA2 WHERE codice=?"
            Dim objCommand5 As New OleDb.OleDbCommand(sql2, objConnectionFTPA)
            objCommand5.Parameters.AddWithValue("@codice", codice)
            Dim objData5 As OleDb.OleDbDataReader = objCommand5.ExecuteReader()
            objData5.Read()
            paese = objData5(0).ToString
            objData5.Close()

        End If

        If objConnectionFTPA.State = ConnectionState.Open Then objConnectionFTPA.Close()
        Return paese
    End Function

    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        ' The typed character is replaced: Asc gives its code, Maius is applied to that code, and
        ' Convert.ToChar turns the result back into the character the combo receives.
        e.KeyChar = Convert.ToChar(Maius(Asc(e.KeyChar))).ToString
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' The raw text is kept in VARCombobox1, and TextBox1 shows the stato for that code; an
        ' unknown code leaves TextBox1 empty.
        VARCombobox1 = ComboBox1.Text
        TextBox1.Text = RicavaPaese(ComboBox1.Text)
    End Sub

    ''' <summary>
    ''' The two radio-button handlers swap which side is editable: TextBox13 or the pair TextBox14
    ''' and TextBox15. Only the button that becomes checked changes anything, since the other one's
    ''' handler sees Checked as False.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked Then
            TextBox13.Enabled = False
            TextBox14.Enabled = True
            TextBox15.Enabled = True
        End If
    End Sub


    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        If RadioButton1.Checked Then
            TextBox13.Enabled = True
            TextBox14.Enabled = False
            TextBox15.Enabled = False
        End If
    End Sub

    Private Sub ComboBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.KeyChar = Convert.ToChar(Maius(Asc(e.KeyChar))).ToString
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        ' The text is kept in VARCombobox3 before TextBox27's state is set.
        VARCombobox3 = ComboBox3.Text
        ' TextBox27 holds the parenthesised part taken from column 5 in
        ' CaricaDatiIntestazioneDatiSocietari, and it is editable only when the code is exactly
        ' "IT".
        If ComboBox3.Text <> "IT" Then
            TextBox27.Enabled = False
        Else
            TextBox27.Enabled = True
        End If
    End Sub

    Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint

    End Sub

    ''' <summary>
    ''' CheckBox4 and CheckBox5 are set by CaricaDatiIntestazioneCP, which enables Panel11 and
    ''' Panel12 through these handlers.
    ''' </summary>
    Private Sub CheckBox4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox4.CheckedChanged
        If CheckBox4.Checked Then
            Panel11.Enabled = True
        Else
            Panel11.Enabled = False
        End If
    End Sub

    Private Sub CheckBox8_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox8.CheckedChanged
        ' TextBox36 depends on three boxes, so it is recomputed first; ComboBox4 then follows
        ' CheckBox8 alone.
        CapitaleSocialeEnabled()

        If CheckBox8.Checked Then
            ComboBox4.Enabled = True
        Else
            ComboBox4.Enabled = False
        End If
    End Sub

    Private Sub CheckBox7_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox7.CheckedChanged
        CapitaleSocialeEnabled()
    End Sub

    Private Sub CheckBox6_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox6.CheckedChanged
        CapitaleSocialeEnabled()
    End Sub

    Private Sub CapitaleSocialeEnabled()
        ' TextBox36 stays editable while at least one of CheckBox6, CheckBox7 and CheckBox8 is
        ' checked. For example, unchecking CheckBox7 while CheckBox8 is still checked leaves it
        ' enabled.
        If CheckBox6.Checked = True Or CheckBox7.Checked = True Or CheckBox8.Checked = True Then
            TextBox36.Enabled = True
        Else
            TextBox36.Enabled = False
        End If
    End Sub

    Private Sub CheckBox5_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox5.CheckedChanged
        If CheckBox5.Checked Then
            Panel12.Enabled = True
        Else
            Panel12.Enabled = False
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked Then
            Panel13.Enabled = True
        Else
            Panel13.Enabled = False
        End If
    End Sub

    Private Sub CheckBox3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        If CheckBox3.Checked Then
            Panel16.Enabled = True
        Else
            Panel16.Enabled = False
        End If
    End Sub

    Private Sub ComboBox12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox12.KeyPress
        e.KeyChar = Convert.ToChar(Maius(Asc(e.KeyChar))).ToString
    End Sub

    Private Sub ComboBox12_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox12.SelectedIndexChanged
        TextBox73.Text = RicavaValuta(ComboBox12.Text)
    End Sub

    Private Sub Panel19_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel19.Paint

    End Sub

    Private Sub CheckBox2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        If CheckBox2.Checked Then
            Panel20.Enabled = True
        Else
            Panel20.Enabled = False
        End If
    End Sub

    Private Sub CheckBox9_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox9.CheckedChanged
        ' Besides enabling TextBox79, the box writes "SI" or "NO" into TextBox80, the same
        ' convention the stored flags in CaricaDatiIntestazioneCP are read with.
        If CheckBox9.Checked Then
            TextBox80.Text = "SI"
            TextBox79.Enabled = True
        Else
            TextBox80.Text = "NO"
            TextBox79.Enabled = False
        End If
    End Sub

    Private Sub CheckBox10_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox10.CheckedChanged
        If CheckBox10.Checked Then
            Panel21.Enabled = True
        Else
            Panel21.Enabled = False
        End If
    End Sub

    Private Sub CheckBox11_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox11.CheckedChanged
        If CheckBox11.Checked Then
            Panel22.Enabled = True
        Else
            Panel22.Enabled = False
        End If
    End Sub

    Private Sub CheckBox12_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox12.CheckedChanged
        ' TextBox92 mirrors CheckBox12 as "SI" or "NO", following that same convention.
        If CheckBox12.Checked Then
            TextBox92.Text = "SI"
        Else
            TextBox92.Text = "NO"
        End If
    End Sub


End Class
