' Records goods loads and computes on-hand stock for one item in one warehouse through the shared
' OleDb connection objConnection, which each routine opens if closed and closes when done. When
' the form is shown it fills its combos, reads the 2.0 flag and sets caption labels. That order
' matters because AssegnaDatiMerce reads the type that RiempiComboTipologie puts in TextBox12.
' Choosing a warehouse in ComboBox1 recomputes stock into TextBox14. movimento writes a CARICO row
' that the stock query later counts, because it stores the chosen warehouse in both warehouse
' columns. The routines that use On Error show a message and append a line to Error.log in the
' startup folder.
Partial Public Class ModMerce
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Inserts a CARICO movement for the item in TextBox1/TextBox2, using the quantity in
    ''' TextBox13, the date from DateTimePicker1 and the warehouse named in ComboBox1, then appends
    ''' an audit row to Operazioni. A runtime error jumps to errori, and on success control also
    ''' falls through into errori, where Err.Number is 0 and nothing happens.
    ''' </summary>
    Private Sub movimento()
        'Carico merce.
        On Error GoTo errori

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        'Per lanciare query con apici.
        TextBox1.Text = TextBox1.Text.Replace("'", "''")
        TextBox2.Text = TextBox2.Text.Replace("'", "''")
        TextBox3.Text = TextBox3.Text.Replace("'", "''")
        TextBox4.Text = TextBox4.Text.Replace("'", "''")
        TextBox5.Text = TextBox5.Text.Replace("'", "''")
        TextBox6.Text = TextBox6.Text.Replace("'", "''")
        TextBox7.Text = TextBox7.Text.Replace("'", "''")
        TextBox8.Text = TextBox8.Text.Replace("'", "''")
        TextBox9.Text = TextBox9.Text.Replace("'", "''")
        TextBox10.Text = TextBox10.Text.Replace("'", "''")
        TextBox11.Text = TextBox11.Text.Replace("'", "''")
        TextBox12.Text = TextBox12.Text.Replace("'", "''")
        TextBox13.Text = TextBox13.Text.Replace("'", "''")
        ComboBox1.Text = ComboBox1.Text.Replace("'", "''")

        Dim Str_sqlM As String
        Dim cmd As New OleDb.OleDbCommand
        ' An item matches on barcode, or on internal code only when that code is not empty, so a
        ' blank TextBox2 cannot match every item with a blank CODINT. Only the first row is read;
        ' if none comes back, reading column 0 raises an error that goes to errori.
        Str_sqlM = "SELECT ID FROM Merce WHERE CODBAR='" & TextBox1.Text & "' OR (CODINT='" & TextBox2.Text & "' AND CODINT<>'')"
        cmd = New OleDb.OleDbCommand(Str_sqlM, objConnection)
        Dim tabellaMagazzini As OleDb.OleDbDataReader
        tabellaMagazzini = cmd.ExecuteReader()
        tabellaMagazzini.Read()
        Dim MERCE As Integer
        MERCE = tabellaMagazzini(0)
        tabellaMagazzini.Close()

        Dim sqlNUMMOV As String
        ' Resolves the warehouse ID from its displayed name; if several rows share the name, the
        ' first one returned is used.
        sqlNUMMOV = "SELECT ID FROM Magazzino WHERE Nome='" & ComboBox1.Text & "'"
        Dim cmdNUMMOV = New OleDb.OleDbCommand(sqlNUMMOV, objConnection)
        Dim tabellaMagazziniNUMMOV As OleDb.OleDbDataReader
        tabellaMagazziniNUMMOV = cmdNUMMOV.ExecuteReader()
        tabellaMagazziniNUMMOV.Read()
        Dim Magazzino1 As Integer
        Magazzino1 = tabellaMagazziniNUMMOV(0)
        tabellaMagazziniNUMMOV.Close()

        'scrittura nella tabella movimenti.
        Dim str_sql As String
        ' The date goes into a # literal in month/day/year order, the order Jet/Access SQL reads
        ' such literals in; for example, 5 March 2024 becomes #3/5/2024#. Magazzino1 and
        ' Magazzino2 both get the same warehouse, which is what lets calcolagiacenza count this
        ' load through its Magazzino2 filter.
        str_sql = "INSERT INTO Movimenti (Merce,Data,Tipologia,Quantita,Magazzino1,Magazzino2) " & _
        "VALUES ('" & MERCE & "',#" & DateTimePicker1.Value.Month & "/" & DateTimePicker1.Value.Day & "/" & DateTimePicker1.Value.Year & "#," & _
        "'CARICO','" & TextBox13.Text & "','" & Magazzino1 & "','" & Magazzino1 & "')"
        Dim cmd_Mov As New OleDb.OleDbCommand
        cmd_Mov = New OleDb.OleDbCommand(str_sql, objConnection)
        Dim da As OleDb.OleDbDataAdapter
        ' An INSERT returns no row, so ExecuteScalar yields Nothing and da stays Nothing; the call
        ' is there to run the statement.
        da = DirectCast(cmd_Mov.ExecuteScalar(), OleDb.OleDbDataAdapter)
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        'Per lanciare query con apici.
        TextBox1.Text = TextBox1.Text.Replace("''", "'")
        TextBox2.Text = TextBox2.Text.Replace("''", "'")
        TextBox3.Text = TextBox3.Text.Replace("''", "'")
        TextBox4.Text = TextBox4.Text.Replace("''", "'")
        TextBox5.Text = TextBox5.Text.Replace("''", "'")
        TextBox6.Text = TextBox6.Text.Replace("''", "'")
        TextBox7.Text = TextBox7.Text.Replace("''", "'")
        TextBox8.Text = TextBox8.Text.Replace("''", "'")
        TextBox9.Text = TextBox9.Text.Replace("''", "'")
        TextBox10.Text = TextBox10.Text.Replace("''", "'")
        TextBox11.Text = TextBox11.Text.Replace("''", "'")
        TextBox12.Text = TextBox12.Text.Replace("''", "'")
        TextBox13.Text = TextBox13.Text.Replace("''", "'")
        ComboBox1.Text = ComboBox1.Text.Replace("''", "'")

        'Aggiunge nel registro operazioni.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' The operator name comes from TextBox6 on Principale and is escaped on its own. TextBox1
        ' and TextBox13 are escaped again because they were restored above and are quoted once
        ' more inside the log text.
        Dim UTENTE_operaxione As String = Principale.TextBox6.Text
        UTENTE_operaxione = UTENTE_operaxione.Replace("'", "''")
        TextBox1.Text = TextBox1.Text.Replace("'", "''")
        TextBox13.Text = TextBox13.Text.Replace("'", "''")
        Dim sqlRegistroOperazioni As String
        ' Data stores the date part of Now, and Ora is built from hour and minute without padding,
        ' so 9:05 is stored as 9:5. Testo joins barcode, quantity, movement date and warehouse
        ' name into one description.
        sqlRegistroOperazioni = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Movimento CARICO merce: " & TextBox1.Text & "  Q.tà " & TextBox13.Text & "  Data " & DateTimePicker1.Value & " Magazzino: " & ComboBox1.Text & "','" & UTENTE_operaxione & "')"
        Dim cmdRegOp As New OleDb.OleDbCommand
        cmdRegOp = New OleDb.OleDbCommand(sqlRegistroOperazioni, objConnection)
        Dim daRegOp As OleDb.OleDbDataAdapter
        daRegOp = DirectCast(cmdRegOp.ExecuteScalar(), OleDb.OleDbDataAdapter)
        TextBox1.Text = TextBox1.Text.Replace("''", "'")
        TextBox13.Text = TextBox13.Text.Replace("''", "'")

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

errori:
        ' Reached both after an error and at the normal end. Only a non-zero Err.Number shows the
        ' message and appends a line with day/month/year, time, error number, Erl, form name and
        ' description to Error.log.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
            "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorso As String
            percorso = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(percorso, DateTime.Now.Day.ToString & _
                                         "/" & DateTime.Now.Month.ToString & _
            "/" & DateTime.Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        provabottone()
    End Sub

    Private Sub TextBox13_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        provabottone()
    End Sub



    ''' <summary>
    ''' The button caption decides which barcode print form opens as an MDI child of Principale; a
    ''' caption matching neither string does nothing.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Button3.Text = "Stampa EAN-13" Then
            'Visualizzo stampa codici a barre EAN-13.
            CodBarCreator.MdiParent = Principale
            CodBarCreator.Show()
        End If

        If Button3.Text = "Stampa UPC" Then
            'Visualizzo stampa codici a barre UPC.
            CodBarCreatorUPC.MdiParent = Principale
            CodBarCreatorUPC.Show()
        End If
    End Sub


    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        ' Discarding every key means users can only pick a warehouse name from the list and cannot
        ' type one, so the name lookup in movimento gets a listed name.
        e.Handled = True
    End Sub

    ''' <summary>
    ''' A new warehouse selection refreshes the button state through provabottone, then recomputes
    ''' stock for that warehouse.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        provabottone()
        calcolagiacenza()
    End Sub

    ''' <summary>
    ''' Computes stock up to the date in DateTimePicker1 as loads minus (unloads plus transfers
    ''' out), for the item and the warehouse selected in ComboBox1, and writes it to TextBox14.
    ''' Example: loads of 10 and 5, one unload of 3 and a transfer of 2 to another warehouse give 15
    ''' - (3 + 2) = 10.
    ''' </summary>
    Private Sub calcolagiacenza()
        On Error GoTo errori
        ' Cleared first, so that an early exit or an error leaves the field blank instead of
        ' showing the previous value.
        TextBox14.Text = ""
        ' Both the barcode and the internal code must be filled before any query runs.
        If TextBox1.Text = "" Or TextBox2.Text = "" Then Exit Sub
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim datadata
        datadata = Date.Today
        ' datadata becomes a month/day/year string for the # date literals below; the Date.Today
        ' value is replaced at once.
        datadata = DateTimePicker1.Value.Month & "/" & DateTimePicker1.Value.Day & "/" & DateTimePicker1.Value.Year
        Dim Str_sql As String
        ' Unlike the lookup in movimento, this match also accepts an item whose CODINT alone
        ' equals TextBox2; the ID query below reads only the first match.
        Str_sql = "SELECT count(*) FROM Merce WHERE CODBAR='" & TextBox1.Text.Replace("'", "''") & "' or CODINT='" & TextBox2.Text.Replace("'", "''") & "'"
        Dim cmd = New OleDb.OleDbCommand(Str_sql, objConnection)
        Dim tabella As OleDb.OleDbDataReader
        tabella = cmd.ExecuteReader()
        tabella.Read()
        Dim NumMerce As Integer = tabella(0)
        tabella.Close()
        ' With no matching item, stock is shown as 0 and no movement queries run.
        If NumMerce < 1 Then
            TextBox14.Text = "0"
            Exit Sub
        End If
        Str_sql = "SELECT ID FROM Merce WHERE CODBAR='" & TextBox1.Text.Replace("'", "''") & "' or CODINT='" & TextBox2.Text.Replace("'", "''") & "'"
        Dim cmdID As New OleDb.OleDbCommand
        cmdID = New OleDb.OleDbCommand(Str_sql, objConnection)
        Dim TabellaMer As OleDb.OleDbDataReader
        TabellaMer = cmdID.ExecuteReader()
        TabellaMer.Read()
        Dim numeromerce = TabellaMer(0)
        TabellaMer.Close()

        ' Each movement type is counted before it is summed, because SUM over no rows gives NULL
        ' and assigning DBNull to a Double raises an error that would land in errori; a total
        ' stays 0 when its count is 0. MAGAZZINO is indexed by the combo's SelectedIndex and
        ' compared with the warehouse stored in Magazzino2.
        Str_sql = "SELECT count(*) FROM Movimenti WHERE Merce=" & numeromerce & " and DAta<=#" & datadata & "# and Tipologia='CARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
        Dim cmdNum As New OleDb.OleDbCommand
        cmdNum = New OleDb.OleDbCommand(Str_sql, objConnection)
        Dim TabellaNum As OleDb.OleDbDataReader
        TabellaNum = cmdNum.ExecuteReader()
        TabellaNum.Read()
        NumMerce = TabellaNum(0)
        TabellaNum.Close()
        Dim caricototale As Double = 0
        If NumMerce > 0 Then
            Str_sql = "SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & numeromerce & " and DAta<=#" & datadata & "# and Tipologia='CARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
            Dim cmdnumCARICO As New OleDb.OleDbCommand
            cmdnumCARICO = New OleDb.OleDbCommand(Str_sql, objConnection)
            Dim Tabellanumcarico As OleDb.OleDbDataReader
            Tabellanumcarico = cmdnumCARICO.ExecuteReader()
            Tabellanumcarico.Read()
            caricototale = Tabellanumcarico(0)
            Tabellanumcarico.Close()
        End If

        Str_sql = "SELECT count(*) FROM Movimenti WHERE Merce=" & numeromerce & " and DAta<=#" & datadata & "# and Tipologia='SCARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
        Dim cmdNUMSC As New OleDb.OleDbCommand
        cmdNUMSC = New OleDb.OleDbCommand(Str_sql, objConnection)
        Dim tabellaNUMSC As OleDb.OleDbDataReader
        tabellaNUMSC = cmdNUMSC.ExecuteReader()
        tabellaNUMSC.Read()
        NumMerce = tabellaNUMSC(0)
        tabellaNUMSC.Close()
        Dim scaricototale As Double = 0
        If NumMerce > 0 Then
            Str_sql = "SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & numeromerce & " and DAta<=#" & datadata & "# and Tipologia='SCARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
            Dim cmdnumSCARICO As New OleDb.OleDbCommand
            cmdnumSCARICO = New OleDb.OleDbCommand(Str_sql, objConnection)
            Dim TabellanumSCARICO As OleDb.OleDbDataReader
            TabellanumSCARICO = cmdnumSCARICO.ExecuteReader()
            TabellanumSCARICO.Read()
            scaricototale = TabellanumSCARICO(0)
            TabellanumSCARICO.Close()
        End If

        ' This count gate selects transfers whose Magazzino2 is the selected warehouse. The sum
        ' below instead takes transfers leaving it, where Magazzino1 is the selected warehouse and
        ' Magazzino2 is another one.
        Str_sql = "SELECT count(*) FROM Movimenti WHERE Merce=" & numeromerce & " and DAta<=#" & datadata & "# and Tipologia='SPOSTAMENTO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
        Dim cmdNUMSP As New OleDb.OleDbCommand
        cmdNUMSP = New OleDb.OleDbCommand(Str_sql, objConnection)
        Dim tabellaNUMSP As OleDb.OleDbDataReader
        tabellaNUMSP = cmdNUMSP.ExecuteReader()
        tabellaNUMSP.Read()
        NumMerce = tabellaNUMSP(0)
        tabellaNUMSP.Close()
        ' Declared as Integer, so a fractional transfer sum is rounded on assignment, unlike the
        ' Double totals above.
        Dim spostamentototale As Integer = 0
        If NumMerce > 0 Then
            Str_sql = "SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & numeromerce & " and DAta<=#" & datadata & "# and Tipologia='SPOSTAMENTO' and Magazzino1=" & MAGAZZINO(ComboBox1.SelectedIndex) & " and Magazzino2<>" & MAGAZZINO(ComboBox1.SelectedIndex)
            Dim cmdnumSPOSTAMENTO As New OleDb.OleDbCommand
            cmdnumSPOSTAMENTO = New OleDb.OleDbCommand(Str_sql, objConnection)
            Dim TabellanumSPOSTAMENTO As OleDb.OleDbDataReader
            TabellanumSPOSTAMENTO = cmdnumSPOSTAMENTO.ExecuteReader()
            TabellanumSPOSTAMENTO.Read()
            spostamentototale = TabellanumSPOSTAMENTO(0)
            TabellanumSPOSTAMENTO.Close()
        End If
        Dim giacenzatotale As Object
        ' The result is a Double boxed in an Object and is turned into text with the current
        ' culture's decimal separator when shown.
        giacenzatotale = caricototale - (scaricototale + spostamentototale)
        TextBox14.Text = giacenzatotale

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

errori:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
             "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorso As String
            percorso = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(percorso, DateTime.Now.Day.ToString & _
                                         "/" & DateTime.Now.Month.ToString & _
            "/" & DateTime.Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If


    End Sub

    Private Sub TextBox13_TextChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox13.TextChanged
        provabottone()
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        riempicombomagazzini()
    End Sub

    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Order matters. RiempiComboTipologie fills TextBox12, which AssegnaDatiMerce reads at its
    ''' end, and AssegnaDatiMerce runs last, so its captions replace those set by the type lookup.
    ''' </summary>
    Private Sub ModMerce_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        'Riempio combo tipologie merce.
        RiempiComboTipologie()
        riempicombomagazzini()
        riempiCombo()
        riempiiva()
        controllo2_0()
        AssegnaDatiMerce()
    End Sub


    ''' <summary>
    ''' Counts the type rows first, then reads exactly that many from the ordered query and adds
    ''' column 1 of each to ComboBox3. There is no On Error here, so a database failure propagates
    ''' to the caller.
    ''' </summary>
    Private Sub RiempiComboTipologie()
        ComboBox3.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim Str_sql As String
        Str_sql = "SELECT count(*) FROM TipologieMerce"
        Dim cmdNum = New OleDb.OleDbCommand(Str_sql, objConnection)
        Dim tabellaNum As OleDb.OleDbDataReader
        tabellaNum = cmdNum.ExecuteReader()
        tabellaNum.Read()
        Dim numero As Integer = tabellaNum(0)
        tabellaNum.Close()
        Str_sql = "SELECT * FROM TipologieMerce ORDER BY Tipologia DESC"
        Dim cmd As OleDb.OleDbCommand
        cmd = New OleDb.OleDbCommand(Str_sql, objConnection)
        Dim TabellaTipologie As OleDb.OleDbDataReader
        TabellaTipologie = cmd.ExecuteReader()
        Dim i As Integer
        For i = 0 To numero - 1
            TabellaTipologie.Read()
            ComboBox3.Items.Add(TabellaTipologie(1))
        Next
        TabellaTipologie.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' Selects the entry whose index equals the caret position in the combo's text, then copies
        ' the shown type into TextBox12. An empty text ends the routine before the detail lookup.
        ComboBox3.SelectedIndex = (ComboBox3.SelectionStart)
        TextBox12.Text = ComboBox3.Text
        If TextBox12.Text = "" Then Exit Sub

        Dim DescrizioneTipologia, Tipologia As String
        Dim Carattere, Carattere2 As String

        DescrizioneTipologia = ""
        Tipologia = ""
        Carattere = ""
        Carattere2 = ""

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' Columns 2 to 5 of the matching type row fill four caption labels; a NULL in any of them
        ' fails the assignment to String.
        Str_sql = "SELECT * FROM TipologieMerce WHERE Tipologia='" & ComboBox3.Text.Replace("'", "''") & "'"
        Dim cmd2 As OleDb.OleDbCommand
        cmd2 = New OleDb.OleDbCommand(Str_sql, objConnection)
        Dim Tabella2 As OleDb.OleDbDataReader
        Tabella2 = cmd2.ExecuteReader()
        Tabella2.Read()
        DescrizioneTipologia = Tabella2(2)
        Tipologia = Tabella2(3)
        Carattere = Tabella2(4)
        Carattere2 = Tabella2(5)
        Tabella2.Close()

        Label5.Text = DescrizioneTipologia
        Label6.Text = Tipologia
        Label10.Text = Carattere
        Label11.Text = Carattere2
    End Sub


    ''' <summary>
    ''' Sets six caption labels from the Table04 row with ID 1, trimming spaces and substituting a
    ''' default name for each blank value, or uses fixed defaults when that row is missing. The
    ''' defaults differ between the two branches; for example, Label7 gets Linea in one and Dato 03
    ''' in the other. If TextBox12 holds a type, four of those labels are then overwritten from that
    ''' type's TipologieMerce row.
    ''' </summary>
    Private Sub AssegnaDatiMerce()
        'Assegno dati modificabili alle label per i dati merce.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim Str_sqlCaratteristiche As Object = "SELECT count(*) FROM Table04 WHERE ID=" & 1 & ""
        Dim cmdcarat As New OleDb.OleDbCommand(Str_sqlCaratteristiche, objConnection)
        Dim tabellacaratt As OleDb.OleDbDataReader
        tabellacaratt = cmdcarat.ExecuteReader()
        tabellacaratt.Read()
        Dim Numero_caratteristiche As Integer = tabellacaratt(0)
        tabellacaratt.Close()
        If Numero_caratteristiche > 0 Then
            Str_sqlCaratteristiche = "SELECT * FROM Table04 WHERE ID=" & 1 & ""
            Dim cmdcarc As New OleDb.OleDbCommand(Str_sqlCaratteristiche, objConnection)
            Dim tabellacarc As OleDb.OleDbDataReader
            tabellacarc = cmdcarc.ExecuteReader()
            tabellacarc.Read()
            ' TrimStart and TrimEnd with a space argument strip only spaces, so a value made of
            ' tabs or line breaks is not treated as blank.
            Label5.Text = tabellacarc(2).ToString.TrimStart(" ").TrimEnd(" ")
            If Label5.Text = "" Then Label5.Text = "Dato 01"
            Label6.Text = tabellacarc(3).ToString.TrimStart(" ").TrimEnd(" ")
            If Label6.Text = "" Then Label6.Text = "Dato 02"
            Label7.Text = tabellacarc(4).ToString.TrimStart(" ").TrimEnd(" ")
            If Label7.Text = "" Then Label7.Text = "Linea"
            Label10.Text = tabellacarc(5).ToString.TrimStart(" ").TrimEnd(" ")
            If Label10.Text = "" Then Label10.Text = "Dato 03"
            Label11.Text = tabellacarc(6).ToString.TrimStart(" ").TrimEnd(" ")
            If Label11.Text = "" Then Label11.Text = "Dato 04"
            Label12.Text = tabellacarc(7).ToString.TrimStart(" ").TrimEnd(" ")
            If Label12.Text = "" Then Label12.Text = "Tipologia"
            tabellacarc.Close()
        Else
            Label5.Text = "Dato 01"
            Label6.Text = "Dato 02"
            Label7.Text = "Dato 03"
            Label10.Text = "Dato 04"
            Label11.Text = "Dato 05"
            Label12.Text = "Dato 06"
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        If TextBox12.Text = "" Then Exit Sub

        Dim DescrizioneTipologia, Tipologia As String
        Dim Carattere, Carattere2 As String

        DescrizioneTipologia = ""
        Tipologia = ""
        Carattere = ""
        Carattere2 = ""

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Str_sqlCaratteristiche = "SELECT * FROM TipologieMerce WHERE Tipologia='" & TextBox12.Text.Replace("'", "''") & "'"
        Dim cmd2 As New OleDb.OleDbCommand(Str_sqlCaratteristiche, objConnection)
        Dim Tabella2 As OleDb.OleDbDataReader
        Tabella2 = cmd2.ExecuteReader()
        Tabella2.Read()
        DescrizioneTipologia = Tabella2(2)
        Tipologia = Tabella2(3)
        Carattere = Tabella2(4)
        Carattere2 = Tabella2(5)
        Tabella2.Close()

        Label5.Text = DescrizioneTipologia
        Label6.Text = Tipologia
        Label10.Text = Carattere
        Label11.Text = Carattere2

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub




    '2.0
    Private Sub controllo2_0()
        ' Sets controlloDUE_ZERO to 1 only when Table19 has exactly one row with CODICE '2.0';
        ' zero or several such rows give 0. numeroC is an Object, so the comparison with 1 is
        ' late-bound.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim numC As Object = "SELECT count(*) FROM Table19 WHERE CODICE='2.0'"
        Dim cmdNumC = New OleDb.OleDbCommand(numC, objConnection)
        Dim tabellaNumC As OleDb.OleDbDataReader
        tabellaNumC = cmdNumC.ExecuteReader()
        tabellaNumC.Read()
        Dim numeroC As Object = tabellaNumC(0)
        tabellaNumC.Close()
        If numeroC = 1 Then
            'Blocco sotto importi e lotti.
            controlloDUE_ZERO = 1
        Else
            controlloDUE_ZERO = 0
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub


    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        ' Character code 46 is the period. Typing it shows a reminder that the comma is the
        ' decimal separator, and the check below then discards the key as well.
        If Asc(e.KeyChar) = 46 Then
            MsgBox("Attenziopne!" & vbCr & "Per le cifre decimali utilizzare la virgola.", MsgBoxStyle.Information)
        End If

        ' Only digits, backspace (8) and comma (44) pass. Any other key, including the period, is
        ' marked handled and never reaches the box.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub

End Class
