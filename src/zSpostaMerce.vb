' Lets the user move a quantity of an article from one warehouse to another: it lists the stock of
' a source warehouse in a grid, takes a quantity and a destination, then records the move.
' controllo2_0 picks one of two data models when the form is shown, by reading Table19. With the
' flag at 1, stock is read from and written to per-warehouse rows of Table20 (mostraNUOVA,
' SPOSTANUOVA). With it at 0, stock is recomputed from the Movimenti ledger (riempilista) and only
' a movement is written (SPOSTAVECCHIA). Both paths end in SpostaLaMerce, which appends a
' SPOSTAMENTO movement and an Operazioni audit line, followed by resettaForm. The steps must run
' in order (search, click a row, pick a destination and quantity) because checkbottone2 disables
' the destination and quantity whenever the search inputs change.
Imports MySql.Data.MySqlClient
Public Class zSpostaMerce

    Private LUNGHEZZA As Integer = 13
    ''' <summary>
    ''' Maps a position in ComboBox1 to the ID of the Magazzino row shown there.
    ''' riempicombomagazzini fills entry i from the i-th row ordered by Nome, so SelectedIndex 0
    ''' gives the ID of the alphabetically first warehouse. Indexes 0 to 50000 exist.
    ''' </summary>
    Private MAGAZZINO(50000) As Integer
    ''' <summary>
    ''' Holds the same ID list as MAGAZZINO, filled in the same loop, but it is read with
    ''' ComboBox2's SelectedIndex for the destination warehouse. Both combos get the same items in
    ''' the same order, so equal indexes give equal IDs.
    ''' </summary>
    Private MAGAZZINO2(50000) As Integer
    Private chiudi As Integer = 0
    ''' <summary>
    ''' Mode flag set by controllo2_0 before any search. 1 selects the Table20 stock rows
    ''' (mostraNUOVA, SPOSTANUOVA); 0 selects stock computed from Movimenti (mostraVECCHIA,
    ''' SPOSTAVECCHIA).
    ''' </summary>
    Private controlloDUE_ZERO As Integer = 0
    ''' <summary>
    ''' OLE DB Jet connection to the file path held in Principale.TextBox5. Like the MySQL
    ''' connections below, its string is built from Principale's controls when this form is
    ''' constructed, so those values must already be set then.
    ''' </summary>
    Dim objConnectionLOC As New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Principale.TextBox5.Text + ";Persist Security Info=False")
    ''' <summary>
    ''' Main MySQL connection. Each routine opens it only when its State is Closed and closes it
    ''' again after its own queries.
    ''' </summary>
    Private objConnection As New MySql.Data.MySqlClient.MySqlConnection("Data Source=" + Principale.TextBoxiIndirizzo.Text + ";Database=" + Principale.TextBoxiDatabase.Text + ";User=" + Principale.TextBoxiUser.Text + ";Password=" + Principale.TextBoxiPassword.Text + ";Connect Timeout=30;")
    ''' <summary>
    ''' Second connection to the same database. A MySQL connection can have only one open data
    ''' reader, so loops that keep a reader open on one connection run their per-row queries on
    ''' another.
    ''' </summary>
    Private objConnectionbis As New MySql.Data.MySqlClient.MySqlConnection("Data Source=" + Principale.TextBoxiIndirizzo.Text + ";Database=" + Principale.TextBoxiDatabase.Text + ";User=" + Principale.TextBoxiUser.Text + ";Password=" + Principale.TextBoxiPassword.Text + ";Connect Timeout=30;")
    ''' <summary>
    ''' Third connection, needed by SPOSTANUOVA. It holds the source row reader on objConnectionbis
    ''' and the destination row reader here, while writing through objConnection.
    ''' </summary>
    Private objConnectionbis2 As New MySql.Data.MySqlClient.MySqlConnection("Data Source=" + Principale.TextBoxiIndirizzo.Text + ";Database=" + Principale.TextBoxiDatabase.Text + ";User=" + Principale.TextBoxiUser.Text + ";Password=" + Principale.TextBoxiPassword.Text + ";Connect Timeout=30;")

    ''' <summary>
    ''' Loading is left to zSpostaMerce_Shown, which runs after the form is first displayed.
    ''' </summary>
    Private Sub zSpostaMerce_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Fills both warehouse combos and the two ID arrays from the Magazzino table. When there is no
    ''' warehouse, it disables both combos, warns the user and closes the form. It runs on first
    ''' show and again from resettaForm after each move.
    ''' </summary>
    Private Sub riempicombomagazzini()
        ' Any runtime error jumps to Errore, where it is shown and appended to Error.log in the
        ' startup folder. On success, execution falls into the same label with Err.Number at 0, so
        ' nothing is reported.
        On Error GoTo Errore
        ' Clearing first means a second call from resettaForm does not duplicate the items.
        ComboBox1.Items.Clear()
        ComboBox2.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sSQL As String
        Dim cmd As MySql.Data.MySqlClient.MySqlCommand
        Dim dr As MySql.Data.MySqlClient.MySqlDataReader

        Dim valNum As Integer
        ' This count decides how many times the second reader is advanced, so the combos and
        ' arrays receive exactly that many entries.
        sSQL = "SELECT count(*) FROM Magazzino"
        cmd = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
        dr = cmd.ExecuteReader()
        dr.Read()
        valNum = dr(0)
        dr.Close()
        If valNum > 0 Then
            ComboBox1.Enabled = True
            ComboBox1.Text = ""
            sSQL = "SELECT ID,Nome FROM Magazzino ORDER BY Nome"
            Dim cmd2 As MySql.Data.MySqlClient.MySqlCommand
            Dim dr2 As MySql.Data.MySqlClient.MySqlDataReader
            cmd2 = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
            dr2 = cmd2.ExecuteReader()
            Dim i As Integer
            ' Index i is the same for the combo items and the array entries, which is what lets
            ' SelectedIndex find the ID later. For example, with Nord (ID 7) and Centro (ID 3),
            ' item 0 is Centro and MAGAZZINO(0) = 3.
            For i = 0 To valNum - 1
                dr2.Read()
                ComboBox1.Items.Add(dr2(1))
                ComboBox2.Items.Add(dr2(1))
                MAGAZZINO(i) = dr2(0)
                MAGAZZINO2(i) = dr2(0)
            Next i
            dr2.Close()
        Else
            ComboBox1.Enabled = False
            ComboBox1.Text = "Nessun magazzino"
            ComboBox2.Enabled = False
            ComboBox2.Text = "Nessun magazzino"
            MsgBox("Prima di poter caricare la merce" + Chr(13) + "bisogna inserire almeno un magazzino." + Chr(13), MsgBoxStyle.Exclamation)
            ' Closing the form does not end this routine, which continues and closes the
            ' connection below.
            Me.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Errore:
        ' Err.Number is non-zero only when an error jumped here. The log line adds the date,
        ' hour:minute, Err.Erl and the description, and ends with CR LF so each error gets its own
        ' line.
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString + Chr(13) & _
            "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim file = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(file, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description + Chr(13) + Chr(10))
        End If
    End Sub


    ''' <summary>
    ''' Marking every key press as handled blocks typing, so the combo text only changes by choosing
    ''' a listed warehouse.
    ''' </summary>
    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        checkbottone2()
    End Sub
    ''' <summary>
    ''' Enables the search button from the search inputs and unconditionally disables the
    ''' destination combo and quantity box. After any change to the criteria, a grid row must
    ''' therefore be clicked again. And binds tighter than Or, so the test reads (text given And
    ''' (all selected Or warehouse chosen)) Or (all selected And warehouse chosen). Text 'abc' with
    ''' no warehouse and "all" unselected leaves Button2 off. "All" plus a warehouse turns it on
    ''' even with empty text.
    ''' </summary>
    Private Sub checkbottone2()
        If TextBox1.Text <> "" And ((RadioButton1.Checked = True) Or ComboBox1.Text <> "") Or (RadioButton1.Checked = True And ComboBox1.Text <> "") Then
            Button2.Enabled = True
        Else
            Button2.Enabled = False
        End If
        ComboBox2.Enabled = False
        TextBox2.Enabled = False
    End Sub

    ''' <summary>
    ''' Enables the move button only when all of these hold: both warehouses are chosen, Button2 is
    ''' on, the source and destination IDs differ, and the typed quantity does not exceed column 1
    ''' of the current grid row. An empty quantity counts as 0, and Int drops any fraction. When
    ''' either combo is empty, Button1 keeps its previous state.
    ''' </summary>
    Private Sub checkbottone1()
        Dim valNum As Integer
        If TextBox2.Text = "" Then
            valNum = 0
        Else
            valNum = Int(TextBox2.Text)
        End If
        If ComboBox1.Text <> "" And ComboBox2.Text <> "" Then
            ' Reads the current row, so a row must be selected. For example, source ID 3,
            ' destination ID 7, 5 available and 4 typed turn Button1 on. Picking the same
            ' warehouse on both sides, or typing 6, keeps it off.
            If (Button2.Enabled = True And ComboBox2.Text <> "" And MAGAZZINO(ComboBox1.SelectedIndex) <> MAGAZZINO2(ComboBox2.SelectedIndex)) And (valNum <= Int(DataGridView1.CurrentRow.Cells(1).Value.ToString())) Then
                Button1.Enabled = True
            Else
                Button1.Enabled = False
            End If
        End If
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        checkbottone2()
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        checkbottone2()
    End Sub


    ''' <summary>
    ''' Search button. Every branch loads the grid with the routine for the current mode. Only an
    ''' unfiltered search (RadioButton1) in mode 1 first asks for confirmation; answering No leaves
    ''' the grid as it was.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If RadioButton1.Checked = True Then
            If controlloDUE_ZERO = 1 Then

                If MsgBox("Selezionando tutti gli artricoli, senza applicare nessun filtro," + Chr(13) + "L'operazione potrebbe richiedere molto tempo. Proseguire comunque?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    If controlloDUE_ZERO = 1 Then
                        mostraNUOVA()
                    Else
                        mostraVECCHIA()
                    End If
                End If
            Else
                If controlloDUE_ZERO = 1 Then
                    mostraNUOVA()
                Else
                    mostraVECCHIA()
                End If
            End If
        Else
            If controlloDUE_ZERO = 1 Then
                mostraNUOVA()
            Else
                mostraVECCHIA()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Binds the search text and the MultiBC text wrapped in % wildcards, so LIKE matches them
    ''' anywhere in the column: '123' becomes '%123%' and matches 'A1234'. Both are bound whether or
    ''' not the query text uses the placeholder.
    ''' </summary>
    Private Sub AggiungiParametriRicerca(ByVal cmd As MySql.Data.MySqlClient.MySqlCommand)
        cmd.Parameters.AddWithValue("@testo", "%" & TextBox1.Text & "%")
        cmd.Parameters.AddWithValue("@multibc", "%" & TextBox3.Text & "%")
    End Sub

    ''' <summary>
    ''' Mode 1 listing. It reads the Table20 rows of the source warehouse (CampoN2 holds the
    ''' warehouse ID) that match the search. For each row it shows the matching Merce ID, the stored
    ''' quantity, column 46 and a readable description.
    ''' </summary>
    Private Sub mostraNUOVA()
        DataGridView1.Rows.Clear()
        Dim cmd As MySql.Data.MySqlClient.MySqlCommand
        Dim filtro As String = ""
        Dim filtro2 As String = ""
        Dim MultiBC As String = "1"
        ' filtro2 tests Table20 columns (CampoA1 to CampoA3) and filtro tests the matching Merce
        ' columns (CODBAR, CODINT, Campo1). The value '1' is an always-true condition, so "all
        ' articles", or an unchecked MultiBC box, removes that filter.
        If RadioButton1.Checked = True Then
            filtro = "1"
            filtro2 = "1"
        End If
        If RadioButton2.Checked = True Then
            filtro = "CODBAR LIKE @testo"
            filtro2 = "CampoA1 LIKE @testo"
        End If
        If RadioButton3.Checked = True Then
            filtro = "CODINT LIKE @testo"
            filtro2 = "CampoA2 LIKE @testo"
        End If
        If RadioButton4.Checked = True Then
            filtro = "Campo1 LIKE @testo"
            filtro2 = "CampoA3 LIKE @testo"
        End If
        If CheckBox2.Checked = True Then
            MultiBC = "MultiBC LIKE @multibc"
        Else
            MultiBC = "1"
        End If
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' Counting first lets the grid receive all its rows at once and bounds the read loop. A
        ' count of 12 adds rows 0 to 11, each filled in order from the next reader row.
        Dim sSQL As String = "SELECT count(*) FROM Table20 WHERE CampoN2=" & MAGAZZINO(ComboBox1.SelectedIndex) & " AND " & filtro2 & " AND " & MultiBC
        cmd = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
        AggiungiParametriRicerca(cmd)
        Dim dr2 As MySql.Data.MySqlClient.MySqlDataReader = cmd.ExecuteReader()
        dr2.Read()
        Dim valNum As Integer = dr2(0)
        dr2.Close()
        Dim detaglio As String
        If valNum > 0 Then
            DataGridView1.Rows.Add(valNum)
            sSQL = "SELECT * FROM Table20 WHERE CampoN2=" & MAGAZZINO(ComboBox1.SelectedIndex) & " AND " & filtro2 & " AND " & MultiBC
            Dim cmd2 As MySql.Data.MySqlClient.MySqlCommand
            Dim dr As MySql.Data.MySqlClient.MySqlDataReader
            cmd2 = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
            AggiungiParametriRicerca(cmd2)
            dr = cmd2.ExecuteReader()
            Dim cmd3 As MySql.Data.MySqlClient.MySqlCommand
            Dim dr3 As MySql.Data.MySqlClient.MySqlDataReader
            Dim nrow As Integer
            Dim valNum2 As Integer
            ' The Table20 reader stays open on objConnection for the whole loop, so the Merce
            ' lookup for each row goes through objConnectionbis.
            If objConnectionbis.State = ConnectionState.Closed Then
                objConnectionbis.Open()
            End If
            For nrow = 0 To valNum - 1
                dr.Read()
                ' Finds the Merce article whose barcode or internal code equals this Table20 row's
                ' columns 2 and 3. The <>'' tests keep an empty code from matching every article
                ' whose code is also empty. Only the first ID returned is used.
                sSQL = "SELECT ID FROM Merce WHERE ((CODBAR=@codbar AND CODBAR<>'') OR (CODINT=@codint AND CODINT<>'')) " & " AND (" & filtro & ") AND " & MultiBC & ""
                cmd3 = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnectionbis)
                cmd3.Parameters.AddWithValue("@codbar", dr(2).ToString)
                cmd3.Parameters.AddWithValue("@codint", dr(3).ToString)
                AggiungiParametriRicerca(cmd3)
                dr3 = cmd3.ExecuteReader()
                dr3.Read()
                valNum2 = dr3(0)
                dr3.Close()
                ' Column 0 holds the Merce ID, which SPOSTANUOVA and SpostaLaMerce use as CODICE
                ' and Merce. Column 1 holds Table20 column 25, the position SPOSTANUOVA reads as
                ' CampoN1, and it caps the quantity box.
                DataGridView1(0, nrow).Value = valNum2
                DataGridView1(1, nrow).Value = dr(25)
                DataGridView1(2, nrow).Value = dr(46)
                detaglio = ""
                detaglio = detaglio & " Cod. Barre: " & dr(2).ToString & " - "
                detaglio = detaglio & " Cod. Esterno: " & dr(8).ToString & " - "
                detaglio = detaglio & " Cod. Interno: " & dr(3).ToString & " - "
                detaglio = detaglio & " Modello: " & dr(4).ToString & " - "
                detaglio = detaglio & " Linea: " & dr(7).ToString & " - "
                detaglio = detaglio & " Calibro: " & dr(5).ToString & " - "
                detaglio = detaglio & " Ponte: " & dr(9).ToString & " - "
                detaglio = detaglio & " Asta: " & dr(6).ToString & " - "
                detaglio = detaglio & " Colore: " & dr(10).ToString & " - "
                detaglio = detaglio & " Tipologia: " & dr(11).ToString & " - "
                ' Prezzo A is added only when the main form's caption is 'Amministratore'. All
                ' positions follow the column order of SELECT * on Table20, so reordering that
                ' table changes what is shown.
                If Principale.Text = "Amministratore" Then
                    detaglio = detaglio & " Prezzo A: " & dr(22).ToString & " - "
                End If
                detaglio = detaglio & " Prezzo V: " & dr(23).ToString & " - "
                detaglio = detaglio & " Note: " & dr(35).ToString & dr(36).ToString & dr(37).ToString & dr(38).ToString & " - "
                detaglio = detaglio & " Fornitore: " & dr(12).ToString & " - "
                DataGridView1(3, nrow).Value = detaglio
            Next
            dr.Close()
        End If
        ' objConnectionbis stays open here. Later routines open it only when its State is Closed,
        ' so it is reused.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Mode 0 listing. It requires a source warehouse, rebuilds the grid from Movimenti, and then
    ''' disables the destination and the move button until a row is clicked.
    ''' </summary>
    Private Sub mostraVECCHIA()
        If ComboBox1.Text <> "" Then
            clearlista()
            riempilista()
            ComboBox2.Enabled = False
            Button1.Enabled = False
        Else
            MsgBox("Per effettuare la ricerca bisogna prima selezionare un magazzino di partenza.", MsgBoxStyle.Exclamation)
        End If

    End Sub

    Private Sub clearlista()
        DataGridView1.Rows.Clear()
    End Sub

    ''' <summary>
    ''' Computes stock for each article that has movements up to the picked date and lists those
    ''' above zero. For one warehouse, stock is loads plus incoming moves minus unloads minus
    ''' outgoing moves. For 'Tutti', it is loads minus unloads over all warehouses. Articles are
    ''' walked by a reader on objConnectionbis, while each per-article query runs on objConnection.
    ''' </summary>
    Private Sub riempilista()
        On Error GoTo Errore
        Dim filtro As String = ""
        Dim filtro2 As String = ""
        Dim MultiBC As Object = "1"
        ' Only filtro is used in the queries below; it tests Merce columns, with '1' as the
        ' always-true value for all articles.
        If RadioButton1.Checked = True Then
            filtro = "1"
            filtro2 = "1"
        End If
        If RadioButton2.Checked = True Then
            filtro = "CODBAR LIKE @testo"
        End If
        If RadioButton3.Checked = True Then
            filtro = "CODINT LIKE @testo"
        End If
        If RadioButton4.Checked = True Then
            filtro = "Campo1 LIKE @testo"
        End If
        If CheckBox2.Checked = True Then
            MultiBC = "MultiBC LIKE @multibc"
        End If
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        If objConnectionbis.State = ConnectionState.Closed Then
            objConnectionbis.Open()
        End If
        'Impostata la data corrente
        Dim DataDaLavorare As Object = Date.Today
        Dim datatabella As String
        datatabella = DataDaLavorare.Month & "/" & DataDaLavorare.Day & "/" & DataDaLavorare.Year
        Dim sSQL As String
        Dim detaglio As String
        Dim cmd As MySql.Data.MySqlClient.MySqlCommand
        Dim dr As MySql.Data.MySqlClient.MySqlDataReader
        Dim rowID As Integer
        Dim valNum As Integer
        Dim CONTATORE_TOTALE As Integer
        ' The picked date, formatted by Principale.DataMySql, replaces today's date computed
        ' above. Every query compares Data against it with <=, so movements after that date are
        ' ignored.
        datatabella = Principale.DataMySql(DateTimePicker1.Value.Date, "D")
        ' Choosing 'Tutti' selects the all-warehouses branch; any other choice uses the ID at the
        ' selected index.
        If ComboBox1.Text <> "Tutti" Then
            ' Counts the distinct articles that have entered this warehouse (Magazzino2) by the
            ' date. The loop below reads exactly that many rows.
            sSQL = "SELECT count(*) FROM ( SELECT distinct(Merce) FROM Movimenti WHERE Data<='" & datatabella & "' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex) & ") AS T"
            Dim cmd1 As MySql.Data.MySqlClient.MySqlCommand
            Dim dr1 As MySql.Data.MySqlClient.MySqlDataReader
            cmd1 = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
            dr1 = cmd1.ExecuteReader()
            dr1.Read()
            valNum = dr1(0)
            dr1.Close()
            If valNum > 0 Then
                ' Read on objConnectionbis so the per-article queries inside the loop can use
                ' objConnection while this reader stays open.
                sSQL = "SELECT distinct(Merce) FROM Movimenti WHERE DAta<='" & datatabella & "' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                Dim cmd2 As MySql.Data.MySqlClient.MySqlCommand
                Dim dr2 As MySql.Data.MySqlClient.MySqlDataReader
                cmd2 = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnectionbis)
                dr2 = cmd2.ExecuteReader()
                Dim i As Integer
                For i = 0 To valNum - 1
                    dr2.Read()
                    ' This count runs over the whole Merce table with the search filter, not over
                    ' the current article. When it is zero, the article is skipped.
                    sSQL = "SELECT Count(*) FROM Merce WHERE " & filtro & " AND " & MultiBC & ""
                    Dim cmd0 As MySql.Data.MySqlClient.MySqlCommand
                    Dim dr0 As MySql.Data.MySqlClient.MySqlDataReader
                    cmd0 = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
                    AggiungiParametriRicerca(cmd0)
                    dr0 = cmd0.ExecuteReader()
                    dr0.Read()
                    Dim valNum0 As Integer = dr0(0)
                    dr0.Close()
                    If valNum0 > 0 Then
                        ' Each movement type is counted before it is summed. SUM over no rows
                        ' returns NULL, which cannot be stored in a Double, so a zero count leaves
                        ' the total at 0.
                        sSQL = "SELECT count(*) FROM Movimenti WHERE Merce=" & dr2(0) & " and DAta<='" & datatabella & "' and Tipologia='CARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                        Dim cmdr0 As MySql.Data.MySqlClient.MySqlCommand
                        Dim drr0 As MySql.Data.MySqlClient.MySqlDataReader
                        cmdr0 = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
                        drr0 = cmdr0.ExecuteReader()
                        drr0.Read()
                        valNum = drr0(0)
                        drr0.Close()
                        'M SQL CAR
                        Dim QU_MSQLcar As Double = 0
                        If valNum > 0 Then
                            sSQL = "SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & dr2(0) & " and DAta<='" & datatabella & "' and Tipologia='CARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                            Dim cmdr1 As MySql.Data.MySqlClient.MySqlCommand
                            Dim drr1 As MySql.Data.MySqlClient.MySqlDataReader
                            cmdr1 = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
                            drr1 = cmdr1.ExecuteReader()
                            drr1.Read()
                            QU_MSQLcar = drr1(0)
                            drr1.Close()
                        End If
                        'M SQL SCA
                        sSQL = "SELECT count(*) FROM Movimenti WHERE Merce=" & dr2(0) & " and DAta<='" & datatabella & "' and Tipologia='SCARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                        Dim cmdr2 As MySql.Data.MySqlClient.MySqlCommand
                        Dim drr2 As MySql.Data.MySqlClient.MySqlDataReader
                        cmdr2 = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
                        drr2 = cmdr2.ExecuteReader()
                        drr2.Read()
                        valNum = drr2(0)
                        drr2.Close()
                        Dim QU_MSQLsca As Double = 0
                        If valNum > 0 Then
                            sSQL = "SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & dr2(0) & " and DAta<='" & datatabella & "' and Tipologia='SCARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                            Dim cmdr1 As MySql.Data.MySqlClient.MySqlCommand
                            Dim drr1 As MySql.Data.MySqlClient.MySqlDataReader
                            cmdr1 = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
                            drr1 = cmdr1.ExecuteReader()
                            drr1.Read()
                            QU_MSQLsca = drr1(0)
                            drr1.Close()
                        End If
                        'M SPO SCA
                        sSQL = "SELECT count(*) FROM Movimenti WHERE Merce=" & dr2(0) & " and DAta<='" & datatabella & "' and Tipologia='SPOSTAMENTO' and Magazzino1=" & MAGAZZINO(ComboBox1.SelectedIndex)
                        Dim cmdrr1 As MySql.Data.MySqlClient.MySqlCommand
                        Dim drrr1 As MySql.Data.MySqlClient.MySqlDataReader
                        cmdrr1 = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
                        drrr1 = cmdrr1.ExecuteReader()
                        drrr1.Read()
                        valNum = drrr1(0)
                        drrr1.Close()
                        Dim QU_MSPsca As Double = 0
                        If valNum > 0 Then
                            sSQL = "SELECT Quantita FROM Movimenti WHERE Merce=" & dr2(0) & " and DAta<='" & datatabella & "' and Tipologia='SPOSTAMENTO' and Magazzino1=" & MAGAZZINO(ComboBox1.SelectedIndex)
                            Dim cmdrr2 As MySql.Data.MySqlClient.MySqlCommand
                            Dim drrr2 As MySql.Data.MySqlClient.MySqlDataReader
                            cmdrr2 = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
                            drrr2 = cmdrr2.ExecuteReader()
                            Dim a As Integer
                            For a = 0 To valNum - 1
                                drrr2.Read()
                                Dim object16 As Object = drrr2(0)
                                QU_MSPsca = QU_MSPsca + drrr2(0)
                            Next
                            drrr2.Close()
                        End If
                        'M SPO CAR
                        sSQL = "SELECT count(*) FROM Movimenti WHERE Merce=" & dr2(0) & " and DAta<='" & datatabella & "' and Tipologia='SPOSTAMENTO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                        Dim cmdrr3 As MySql.Data.MySqlClient.MySqlCommand
                        Dim drrr3 As MySql.Data.MySqlClient.MySqlDataReader
                        cmdrr3 = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
                        drrr3 = cmdrr3.ExecuteReader()
                        drrr3.Read()
                        valNum = drrr3(0)
                        drrr3.Close()
                        Dim QU_MSPcar As Double = 0
                        If valNum > 0 Then
                            sSQL = "SELECT Quantita FROM Movimenti WHERE Merce=" & dr2(0) & " and DAta<='" & datatabella & "' and Tipologia='SPOSTAMENTO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                            Dim cmdrr4 As MySql.Data.MySqlClient.MySqlCommand
                            Dim drrr4 As MySql.Data.MySqlClient.MySqlDataReader
                            cmdrr4 = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
                            drrr4 = cmdrr4.ExecuteReader()
                            Dim a As Integer
                            For a = 0 To valNum - 1
                                drrr4.Read()
                                Dim object16 As Object = drrr4(0)
                                QU_MSPcar = QU_MSPcar + drrr4(0)
                            Next
                            drrr4.Close()
                        End If
                        ' Worked example: 10 loaded, 3 moved in, 4 unloaded and 2 moved out give
                        ' 10 + 3 - (4 + 2) = 7. Storing the result in the Integer valNum rounds
                        ' any fraction. Zero and negative results still add to CONTATORE_TOTALE
                        ' but get no grid row.
                        valNum = QU_MSQLcar + QU_MSPcar - (QU_MSQLsca + QU_MSPsca)
                        rowID = dr2(0)
                        CONTATORE_TOTALE = CONTATORE_TOTALE + valNum
                        If valNum > 0 Then
                            ' One row is appended and then addressed as Rows.Count - 1. Column 0
                            ' gets the Merce ID and column 1 the computed stock, which later caps
                            ' the quantity to move.
                            DataGridView1.Rows.Add(1)
                            ' Merce is read by position, and the positions differ from Table20's.
                            ' Here the barcode is column 1 and the internal code column 2, while
                            ' Table20 holds them at 2 and 3.
                            sSQL = "SELECT * FROM Merce WHERE ID=" & rowID & ""
                            Dim cmd4 As MySql.Data.MySqlClient.MySqlCommand
                            Dim dr3 As MySql.Data.MySqlClient.MySqlDataReader
                            cmd4 = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
                            dr3 = cmd4.ExecuteReader()
                            dr3.Read()
                            detaglio = ""
                            detaglio = detaglio & " Cod. Barre: " & dr3(1).ToString & " - "
                            detaglio = detaglio & " Cod. Esterno: " & dr3(8).ToString & " - "
                            detaglio = detaglio & " Cod. Interno: " & dr3(2).ToString & " - "
                            detaglio = detaglio & " Modello: " & dr3(3).ToString & " - "
                            detaglio = detaglio & " Linea: " & dr3(7).ToString & " - "
                            detaglio = detaglio & " Calibro: " & dr3(5).ToString & " - "
                            detaglio = detaglio & " Ponte: " & dr3(10).ToString & " - "
                            detaglio = detaglio & " Asta: " & dr3(6).ToString & " - "
                            detaglio = detaglio & " Colore: " & dr3(11).ToString & " - "
                            detaglio = detaglio & " Tipologia: " & dr3(12).ToString & " - "
                            If Principale.Text = "Amministratore" Then
                                detaglio = detaglio & " Prezzo A: " & dr3(4).ToString & " - "
                            End If
                            detaglio = detaglio & " Prezzo V: " & dr3(9).ToString & " - "
                            detaglio = detaglio & " Note: " & dr3(13).ToString & dr3(14).ToString & dr3(15).ToString & dr3(16).ToString & " - "
                            detaglio = detaglio & " Fornitore: " & dr3(17).ToString & " - "
                            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = dr3(0)
                            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = dr3(19).ToString
                            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = detaglio
                            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = valNum
                            dr3.Close()
                        End If
                    End If
                Next
                dr2.Close()
            End If
        Else
            ' Across all warehouses, each SPOSTAMENTO subtracts from Magazzino1 and adds to
            ' Magazzino2, so the two cancel. Only loads and unloads are summed, and the search
            ' filter is not applied in this branch.
            sSQL = "SELECT count(*) FROM (SELECT DISTINCT(Merce) FROM Movimenti WHERE DAta<='" & datatabella & "') AS T"
            Dim cmd3 As MySql.Data.MySqlClient.MySqlCommand
            Dim dr4 As MySql.Data.MySqlClient.MySqlDataReader
            cmd3 = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
            dr4 = cmd3.ExecuteReader()
            dr4.Read()
            valNum = dr4(0)
            dr4.Close()
            If valNum > 0 Then
                sSQL = "SELECT DISTINCT(Merce) FROM Movimenti WHERE DAta<='" & datatabella & "'"

                Dim cmd2 As MySql.Data.MySqlClient.MySqlCommand
                Dim dr2 As MySql.Data.MySqlClient.MySqlDataReader
                cmd2 = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnectionbis)
                dr2 = cmd2.ExecuteReader()
                Dim i As Integer
                For i = 0 To valNum - 1
                    dr2.Read()
                    sSQL = "SELECT count(*) FROM Movimenti WHERE Merce=" & dr2(0) & " and DAta<='" & datatabella & "' and Tipologia='CARICO'"
                    Dim cmdr0 As MySql.Data.MySqlClient.MySqlCommand
                    Dim drr0 As MySql.Data.MySqlClient.MySqlDataReader
                    cmdr0 = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
                    drr0 = cmdr0.ExecuteReader()
                    drr0.Read()
                    valNum = drr0(0)
                    drr0.Close()
                    'M SQL CAR
                    Dim QU_MSQLcar As Double = 0
                    If valNum > 0 Then
                        sSQL = "SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & dr2(0) & " and DAta<='" & datatabella & "' and Tipologia='CARICO'"
                        Dim cmdr1 As MySql.Data.MySqlClient.MySqlCommand
                        Dim drr1 As MySql.Data.MySqlClient.MySqlDataReader
                        cmdr1 = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
                        drr1 = cmdr1.ExecuteReader()
                        drr1.Read()
                        QU_MSQLcar = drr1(0)
                        drr1.Close()
                    End If
                    'M SQL SCA
                    sSQL = "SELECT count(*) FROM Movimenti WHERE Merce=" & dr2(0) & " and DAta<='" & datatabella & "' and Tipologia='SCARICO'"
                    Dim cmdr2 As MySql.Data.MySqlClient.MySqlCommand
                    Dim drr2 As MySql.Data.MySqlClient.MySqlDataReader
                    cmdr2 = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
                    drr2 = cmdr2.ExecuteReader()
                    drr2.Read()
                    valNum = drr2(0)
                    drr2.Close()
                    Dim QU_MSQLsca As Double = 0
                    If valNum > 0 Then
                        sSQL = "SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & dr2(0) & " and DAta<='" & datatabella & "' and Tipologia='SCARICO'"
                        Dim cmdr1 As MySql.Data.MySqlClient.MySqlCommand
                        Dim drr1 As MySql.Data.MySqlClient.MySqlDataReader
                        cmdr1 = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
                        drr1 = cmdr1.ExecuteReader()
                        drr1.Read()
                        QU_MSQLsca = drr1(0)
                        drr1.Close()
                    End If
                    ' For example, 20 loaded and 8 unloaded anywhere give 12.
                    valNum = QU_MSQLcar - QU_MSQLsca
                    rowID = dr2(0)
                    CONTATORE_TOTALE = CONTATORE_TOTALE + valNum
                    If valNum > 0 Then
                        DataGridView1.Rows.Add(1)
                        sSQL = "SELECT * FROM Merce WHERE ID=" & rowID & ""
                        Dim cmd4 As MySql.Data.MySqlClient.MySqlCommand
                        Dim dr3 As MySql.Data.MySqlClient.MySqlDataReader
                        cmd4 = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
                        dr3 = cmd4.ExecuteReader()
                        dr3.Read()
                        detaglio = ""
                        detaglio = detaglio & " Cod. Barre: " & dr3(1).ToString & " - "
                        detaglio = detaglio & " Cod. Esterno: " & dr3(8).ToString & " - "
                        detaglio = detaglio & " Cod. Interno: " & dr3(2).ToString & " - "
                        detaglio = detaglio & " Modello: " & dr3(3).ToString & " - "
                        detaglio = detaglio & " Linea: " & dr3(7).ToString & " - "
                        detaglio = detaglio & " Calibro: " & dr3(5).ToString & " - "
                        detaglio = detaglio & " Ponte: " & dr3(10).ToString & " - "
                        detaglio = detaglio & " Asta: " & dr3(6).ToString & " - "
                        detaglio = detaglio & " Colore: " & dr3(11).ToString & " - "
                        detaglio = detaglio & " Tipologia: " & dr3(12).ToString & " - "
                        If Principale.Text = "Amministratore" Then
                            detaglio = detaglio & " Prezzo A: " & dr3(4).ToString & " - "
                        End If
                        detaglio = detaglio & " Prezzo V: " & dr3(9).ToString & " - "
                        detaglio = detaglio & " Note: " & dr3(13).ToString & dr3(14).ToString & dr3(15).ToString & dr3(16).ToString & " - "
                        detaglio = detaglio & " Fornitore: " & dr3(17).ToString & " - "
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = dr3(0)
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = dr3(19).ToString
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = detaglio
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = valNum
                        dr3.Close()
                    End If
                Next
                dr2.Close()
            End If
        End If
        ' The wording depends on valNum, which now holds the last value set in the loop (or the
        ' distinct count when no article was read). The number shown is the running
        ' CONTATORE_TOTALE.
        If valNum > 1 Then
            Label14.Text = CONTATORE_TOTALE & " elementi trovati"
        ElseIf valNum = 1 Then
            Label14.Text = CONTATORE_TOTALE & " elemento trovato"
        Else
            Label14.Text = "Nessun elemento trovato"
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Errore:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & Chr(13) & _
            "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim file = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(file, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description + Chr(13) + Chr(10))
        End If
    End Sub

    ''' <summary>
    ''' Same key blocking as ComboBox1, so the destination can only be chosen from the list.
    ''' </summary>
    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub


    ''' <summary>
    ''' Picking a destination re-evaluates the move button against the selected row.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        checkbottone1()
    End Sub

    ''' <summary>
    ''' Clicking a row makes it the article to move. Its available quantity becomes the default in
    ''' TextBox2, which raises TextChanged and its cap check. The destination and quantity controls
    ''' are then enabled.
    ''' </summary>
    Private Sub DataGridView1_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
        'Aperto dettaglio merce
        If DataGridView1.CurrentRow.Index <> DataGridView1.RowCount Then
            TextBox2.Text = DataGridView1.CurrentRow.Cells(1).Value.ToString
            ComboBox2.Enabled = True
            TextBox2.Enabled = True
            checkbottone1()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the quantity at or below the current row's available amount. An empty box or a lone
    ''' '-' counts as 0, so typing a sign does not raise an error. Other non-numeric text raises
    ''' one, which Errore shows and logs.
    ''' </summary>
    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        On Error GoTo Errore
        Dim valNum As Integer
        If TextBox2.Text = "" Or TextBox2.Text = "-" Then
            valNum = 0
        Else
            valNum = Int(TextBox2.Text)
        End If
        ' Comparing the number with the cell's text converts the text to a number. With 5
        ' available and 8 typed, the text is reset to '5'; this raises TextChanged once more, and
        ' the second pass finds no excess.
        If valNum > DataGridView1.CurrentRow.Cells(1).Value.ToString() Then
            TextBox2.Text = DataGridView1.CurrentRow.Cells(1).Value.ToString()
            TextBox2.TextAlign = HorizontalAlignment.Right
        End If
        checkbottone1()
Errore:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & Chr(13) & _
            "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim file = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(file, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description + Chr(13) + Chr(10))
        End If
    End Sub

    ''' <summary>
    ''' Dates after today are pulled back to today. Once a list exists, cambiodata checks the new
    ''' date against the selected article's outgoing movements.
    ''' </summary>
    Private Sub DateTimePicker1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged
        If DateTimePicker1.Value > Date.Today Then
            DateTimePicker1.Value = Date.Today
        End If
        If DataGridView1.RowCount > 0 Then
            cambiodata()
        End If
    End Sub

    ''' <summary>
    ''' For the selected row's article, looks for SCARICO or SPOSTAMENTO movements dated on or after
    ''' the picked date. If any exist, the picker moves to the latest such movement dated before it,
    ''' or to today when there is none, and Label5 shows that date. With no such later movement, the
    ''' label is hidden and the date stays.
    ''' </summary>
    Private Sub cambiodata()
        On Error GoTo Errore
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        'Impostata la data corrente

        Dim DataDaLavorare As Object = Date.Today
        Dim datatabella As String
        datatabella = DataDaLavorare.Month & "/" & DataDaLavorare.Day & "/" & DataDaLavorare.Year

        Dim sSQL As String
        Dim cmd As MySql.Data.MySqlClient.MySqlCommand
        Dim dr As MySql.Data.MySqlClient.MySqlDataReader
        'Controllo l'articolo non venga fatto scarico per data precedente ed esistente
        Dim rowID As Integer
        Dim valNum As Integer
        Dim valOBJ As Object
        Dim valConta As Object
        Dim valData As Object
        ' As in riempilista, the picked date formatted by DataMySql replaces today's date.
        datatabella = Principale.DataMySql(DateTimePicker1.Value.Date, "D")

        ' Column 0 of the current row holds the Merce ID; the checks below run only when that
        ' article exists.
        sSQL = "SELECT count(*) FROM Merce WHERE ID=" & Int(DataGridView1.CurrentRow.Cells(0).Value.ToString()) & ""
        cmd = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
        dr = cmd.ExecuteReader()
        dr.Read()
        valNum = dr(0)
        'Risultato ottenuto
        dr.Close()

        'AGGIORNAMENTO DELLA DATA DEL SINGOLO MOVIMENTO DA QUI A SOTTO SU SCARICO E SPOSTAMENTO
        'Cerco l'elimato nel database utilizzando la data indicata
        If valNum > 0 Then

            'Cerco l'artocolo preso in esame
            valOBJ = Int(DataGridView1.CurrentRow.Cells(0).Value.ToString())
            sSQL = "SELECT count(*) FROM Movimenti WHERE (Merce=" & valOBJ & ") and (Data>='" & datatabella & "') and (Tipologia='SCARICO' or Tipologia='SPOSTAMENTO')"
            cmd = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
            dr = cmd.ExecuteReader()
            dr.Read()
            valNum = dr(0)
            dr.Close()
            If valNum > 0 Then
                sSQL = "SELECT count(*) FROM Movimenti WHERE (Merce=" & valOBJ & ") and (Data<'" & datatabella & "') and (Tipologia='SCARICO' or Tipologia='SPOSTAMENTO')"
                cmd = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
                dr = cmd.ExecuteReader()
                dr.Read()
                valConta = dr(0)
                dr.Close()
                If valConta > 0 Then
                    'c'è un elemento con data precedente a quella oggetto
                    sSQL = "SELECT Data FROM Movimenti WHERE (Merce=" & valOBJ & ") and Data<'" & datatabella & "' and (Tipologia='SCARICO' or Tipologia='SPOSTAMENTO') ORDER BY Data DESC"
                    cmd = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
                    dr = cmd.ExecuteReader()
                    dr.Read()
                    valData = dr(0)
                    dr.Close()
                    ' Assigning Value raises ValueChanged again, so cambiodata runs once more with
                    ' this date.
                    DateTimePicker1.Value = valData
                    Label5.Text = "Ultima data valevole " & valData
                    Label5.Visible = True
                Else
                    'non esiste un movimento antecedente a quello oggetto e quindi questo rimane valido con la data attuale
                    DateTimePicker1.Value = Date.Today.Date
                    Label5.Text = "Ultima data valevole " & Date.Today.Date
                    Label5.Visible = True
                End If
            Else
                'Non ci sono movimenti post immissione a data precedenti
                Label5.Visible = False
            End If
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Errore:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & Chr(13) & _
            "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim file = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(file, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description + Chr(13) + Chr(10))
        End If
    End Sub


    ''' <summary>
    ''' Move button. Mode 0 only records the movement; mode 1 also updates the Table20 stock rows
    ''' first. Afterwards, if the SchedaLavoro form is visible, its CheckBox2 is flipped. That
    ''' changes Checked whichever state it had, so its CheckedChanged is raised.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If controlloDUE_ZERO = 0 Then
            SPOSTAVECCHIA()

        Else
            SPOSTANUOVA()

        End If
        If SchedaLavoro.Visible Then
            If SchedaLavoro.CheckBox2.Checked Then
                SchedaLavoro.CheckBox2.Checked = False
            Else
                SchedaLavoro.CheckBox2.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the descriptive fields of a Table20 row read with SELECT * into named parameters by
    ''' position: CODICE at 1, CampoA1 to CampoA11 at 2 to 12, CampoV1 and CampoV2 at 22 and 23,
    ''' Note1 to Note4 at 35 to 38. ToString turns DBNull into an empty string.
    ''' </summary>
    Private Sub AggiungiParametriTable20(ByVal cmd As MySql.Data.MySqlClient.MySqlCommand, ByVal dr As MySql.Data.MySqlClient.MySqlDataReader)
        cmd.Parameters.AddWithValue("@CODICE", dr(1).ToString)
        cmd.Parameters.AddWithValue("@CampoA1", dr(2).ToString)
        cmd.Parameters.AddWithValue("@CampoA2", dr(3).ToString)
        cmd.Parameters.AddWithValue("@CampoA3", dr(4).ToString)
        cmd.Parameters.AddWithValue("@CampoA4", dr(5).ToString)
        cmd.Parameters.AddWithValue("@CampoA5", dr(6).ToString)
        cmd.Parameters.AddWithValue("@CampoA6", dr(7).ToString)
        cmd.Parameters.AddWithValue("@CampoA7", dr(8).ToString)
        cmd.Parameters.AddWithValue("@CampoA8", dr(9).ToString)
        cmd.Parameters.AddWithValue("@CampoA9", dr(10).ToString)
        cmd.Parameters.AddWithValue("@CampoA10", dr(11).ToString)
        cmd.Parameters.AddWithValue("@CampoA11", dr(12).ToString)
        cmd.Parameters.AddWithValue("@CampoV1", dr(22).ToString)
        cmd.Parameters.AddWithValue("@CampoV2", dr(23).ToString)
        cmd.Parameters.AddWithValue("@Note1", dr(35).ToString)
        cmd.Parameters.AddWithValue("@Note2", dr(36).ToString)
        cmd.Parameters.AddWithValue("@Note3", dr(37).ToString)
        cmd.Parameters.AddWithValue("@Note4", dr(38).ToString)
    End Sub

    ''' <summary>
    ''' Mode 1 move. It lowers the source Table20 row by the typed quantity, then raises or creates
    ''' the destination row with the source's descriptive fields. It then records the movement
    ''' through SpostaLaMerce and resets the form. All three connections are open because the source
    ''' reader (objConnectionbis) and destination reader (objConnectionbis2) stay open while writes
    ''' go through objConnection.
    ''' </summary>
    Private Sub SPOSTANUOVA()
        Dim cmd As MySql.Data.MySqlClient.MySqlCommand
        Dim dr As MySql.Data.MySqlClient.MySqlDataReader
        Dim valNum As Integer
        Dim sSQL As String

        ' Article ID from grid column 0, written as CODICE in both Table20 rows.
        Dim CODICE As Object = Int(DataGridView1.CurrentRow.Cells(0).Value.ToString())
        ' Available quantity from grid column 1; multiplying by 1 converts the cell text to a
        ' number.
        Dim CampoN1 As Double = DataGridView1.CurrentRow.Cells(1).Value.ToString * 1


        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        If objConnectionbis.State = ConnectionState.Closed Then
            objConnectionbis.Open()
        End If
        If objConnectionbis2.State = ConnectionState.Closed Then
            objConnectionbis2.Open()
        End If

        Dim cmd2 As MySql.Data.MySqlClient.MySqlCommand
        Dim dr2 As MySql.Data.MySqlClient.MySqlDataAdapter

        ' The new source quantity is the grid value minus the moved amount: 10 available and 4
        ' moved store 6. The row is matched by article code and source warehouse ID.
        sSQL = "UPDATE Table20 SET CampoN1=" & CampoN1 - Int(TextBox2.Text) & ""
        sSQL = sSQL & " WHERE CODICE='" & CODICE & "' AND CampoN2=" & MAGAZZINO(ComboBox1.SelectedIndex) & ""

        cmd2 = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
        dr2 = cmd2.ExecuteScalar()

        ' The source row is read here to supply the descriptive columns copied to the destination.
        sSQL = "SELECT * FROM Table20 WHERE CampoN2=" & MAGAZZINO(ComboBox1.SelectedIndex) & " AND CODICE='" & CODICE & "'"
        cmd = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnectionbis)
        dr = cmd.ExecuteReader()
        dr.Read()

        Dim cmd3 As MySql.Data.MySqlClient.MySqlCommand
        Dim dr3 As MySql.Data.MySqlClient.MySqlDataReader
        ' Whether the destination warehouse already has a row for this article decides between
        ' UPDATE and INSERT.
        sSQL = "SELECT Count(*) FROM Table20 WHERE CampoN2=" & MAGAZZINO(ComboBox2.SelectedIndex) & " AND CODICE='" & CODICE & "'"
        cmd3 = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
        dr3 = cmd3.ExecuteReader()
        dr3.Read()
        valNum = dr3(0)
        dr3.Close()
        If valNum > 0 Then
            sSQL = "SELECT * FROM Table20 WHERE CampoN2=" & MAGAZZINO(ComboBox2.SelectedIndex) & " AND CODICE='" & CODICE & "'"
            Dim cmd4 As MySql.Data.MySqlClient.MySqlCommand
            Dim dr4 As MySql.Data.MySqlClient.MySqlDataReader
            cmd4 = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnectionbis2)
            dr4 = cmd4.ExecuteReader()
            dr4.Read()
            sSQL = "UPDATE Table20 SET CODICE=@CODICE,"
            sSQL = sSQL & "CampoA1=@CampoA1,CampoA2=@CampoA2,"
            sSQL = sSQL & "CampoA3=@CampoA3,CampoA4=@CampoA4,"
            sSQL = sSQL & "CampoA5=@CampoA5,CampoA6=@CampoA6,"
            sSQL = sSQL & "CampoA7=@CampoA7,CampoA8=@CampoA8,"
            sSQL = sSQL & "CampoA9=@CampoA9,CampoA10=@CampoA10,"
            sSQL = sSQL & "CampoA11=@CampoA11,"

            sSQL = sSQL & "CampoV1=@CampoV1,CampoV2=@CampoV2,"
            ' The destination row's descriptive fields are overwritten with the source's, so both
            ' rows describe the article the same way.
            sSQL = sSQL & "Note1=@Note1,Note2=@Note2,Note3=@Note3,Note4=@Note4,CampoN1=@CampoN1,CampoN2=" & MAGAZZINO(ComboBox2.SelectedIndex) & ""

            sSQL = sSQL & " WHERE CODICE='" & CODICE & "' AND CampoN2=" & MAGAZZINO(ComboBox2.SelectedIndex) & ""

            Dim cmdX As MySql.Data.MySqlClient.MySqlCommand
            Dim drX As MySql.Data.MySqlClient.MySqlDataAdapter
            cmdX = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
            AggiungiParametriTable20(cmdX, dr)
            ' Destination quantity is the moved amount plus its current CampoN1 (column 25 of
            ' dr4): 4 moved onto 3 gives 7.
            cmdX.Parameters.AddWithValue("@CampoN1", (CDbl(TextBox2.Text) * 1 + dr4(25)) * 1)
            drX = cmdX.ExecuteScalar()

            dr4.Close()
        Else
            ' With no destination row, a new one is inserted with the source's fields, the moved
            ' quantity and the destination ID.
            sSQL = "INSERT INTO Table20 (CODICE,CampoA1,CampoA2,CampoA3,CampoA4,CampoA5,CampoA6,"
            sSQL = sSQL & "CampoA7,CampoA8,CampoA9,CampoA10,CampoA11,"
            sSQL = sSQL & "CampoV1,CampoV2,"
            sSQL = sSQL & "Note1,Note2,Note3,Note4,CampoN1,CampoN2) VALUES ("
            sSQL = sSQL & "@CODICE,@CampoA1,@CampoA2,@CampoA3,@CampoA4,@CampoA5,@CampoA6,@CampoA7,@CampoA8,@CampoA9,@CampoA10,@CampoA11,"

            sSQL = sSQL & "@CampoV1,@CampoV2,"
            sSQL = sSQL & "@Note1,@Note2,@Note3,@Note4," & Int(TextBox2.Text) * 1 & "," & MAGAZZINO(ComboBox2.SelectedIndex) & ""
            sSQL = sSQL & ")"
            Dim cmdX As MySql.Data.MySqlClient.MySqlCommand
            Dim drX As MySql.Data.MySqlClient.MySqlDataAdapter
            cmdX = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
            AggiungiParametriTable20(cmdX, dr)
            drX = cmdX.ExecuteScalar()
        End If
        dr.Close()
        If objConnection.State = ConnectionState.Open Then
            ' The connection is closed before SpostaLaMerce, which opens it again itself.
            objConnection.Close()
        End If
        Call SpostaLaMerce()
        MsgBox("La merce è stata spostata.", MsgBoxStyle.Information)
        resettaForm()
    End Sub
    ''' <summary>
    ''' Mode 0 move: stock is derived from Movimenti, so writing the SPOSTAMENTO movement is the
    ''' whole change.
    ''' </summary>
    Private Sub SPOSTAVECCHIA()
        Call SpostaLaMerce()
        MsgBox("La merce è stata spostata.", MsgBoxStyle.Information)
        resettaForm()
    End Sub
    ''' <summary>
    ''' Reloads the warehouse lists and IDs, then clears the search, the quantity and the grid, so
    ''' the next move starts from a new search.
    ''' </summary>
    Private Sub resettaForm()

        riempicombomagazzini()
        ComboBox1.Text = ""
        ComboBox2.Text = ""
        TextBox1.Text = ""
        TextBox2.Text = ""
        clearlista()

    End Sub
    ''' <summary>
    ''' Writes the move as a SPOSTAMENTO row in Movimenti, then an audit line in Operazioni. Both
    ''' modes call it, and riempilista and cambiodata read these rows back.
    ''' </summary>
    Private Sub SpostaLaMerce()
        On Error GoTo Errore
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sSQL As String
        Dim cmd As MySql.Data.MySqlClient.MySqlCommand
        Dim dr1 As MySql.Data.MySqlClient.MySqlDataAdapter
        ' The Merce ID comes from grid column 0, and the quantity from TextBox2 multiplied by 1 to
        ' turn the text into a number.
        Dim CODICE As Object = Int(DataGridView1.CurrentRow.Cells(0).Value.ToString())
        Dim DATA As Date = Date.Today.Date
        DATA = DateTimePicker1.Value.Date
        ' Magazzino1 is the source and Magazzino2 the destination, matching how riempilista
        ' subtracts SPOSTAMENTO rows by Magazzino1 and adds them by Magazzino2. Data is the picked
        ' date, not today.
        sSQL = "INSERT INTO Movimenti (Merce,Data,Tipologia,Quantita,Magazzino1,Magazzino2) " & _
        "VALUES(" & CODICE & ",'" & Principale.DataMySql(DATA, "D") & "','SPOSTAMENTO','" & TextBox2.Text * 1 & "'," & MAGAZZINO(ComboBox1.SelectedIndex) & "," & MAGAZZINO2(ComboBox2.SelectedIndex) & ")"
        cmd = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
        dr1 = cmd.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim NOMEUTENTE As String = Principale.TextBox6.Text
        ' The audit row uses the current date and hour:minute and the user name shown in
        ' Principale.TextBox6. Its text records the search text, quantity, picked date and both
        ' warehouse names.
        sSQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Principale.DataMySql(Now.Date, "D") & "','" & Principale.DataMySql(Now.Hour & ":" & Now.Minute, "") & "',@testo,@utente)"

        Dim cmdMax3 As MySql.Data.MySqlClient.MySqlCommand
        Dim drMax3 As MySql.Data.MySqlClient.MySqlDataAdapter
        cmdMax3 = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
        cmdMax3.Parameters.AddWithValue("@testo", "Movimento SPOSTAMENTO merce: " & TextBox1.Text & "  Q.tà " & TextBox2.Text & "  Data " & DateTimePicker1.Value & " Magazzino: " & ComboBox1.Text & " a Magazzino: " & ComboBox2.Text)
        cmdMax3.Parameters.AddWithValue("@utente", NOMEUTENTE)
        drMax3 = cmdMax3.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Errore:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & Chr(13) & _
            "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim file = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(file, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description + Chr(13) + Chr(10))
        End If
    End Sub

    ''' <summary>
    ''' Loads the warehouses, reads the mode, and enables the code search only in mode 1. In mode 0,
    ''' the search text and the code radio buttons are disabled, leaving the all-articles option.
    ''' </summary>
    Private Sub zSpostaMerce_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        riempicombomagazzini()
        controllo2_0()
        If controlloDUE_ZERO = 1 Then
            RadioButton2.Enabled = True
            RadioButton3.Enabled = True
            RadioButton4.Enabled = True
            TextBox1.Enabled = True
        Else
            RadioButton2.Enabled = False
            RadioButton3.Enabled = False
            RadioButton4.Enabled = False
            TextBox1.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Sets the mode from Table19. Exactly one row with CODICE '2.0' gives 1; zero rows, or two or
    ''' more, give 0.
    ''' </summary>
    Private Sub controllo2_0()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim cmdMax As MySql.Data.MySqlClient.MySqlCommand
        Dim drMax As MySql.Data.MySqlClient.MySqlDataReader
        Dim valDA = "SELECT count(*) FROM Table19 WHERE CODICE='2.0'"
        cmdMax = New MySql.Data.MySqlClient.MySqlCommand(valDA, objConnection)
        drMax = cmdMax.ExecuteReader()
        drMax.Read()
        Dim QUANTITAS As Object
        QUANTITAS = drMax(0)
        drMax.Close()
        If QUANTITAS = 1 Then
            controlloDUE_ZERO = 1
        Else
            controlloDUE_ZERO = 0
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
    End Sub
End Class
