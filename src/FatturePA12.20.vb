' Holds the invoice form's helper routines: amount formatting, the list of saved documents, the
' proposed invoice number, the preview refresh, the body grids with their add, reset and delete
' handlers, and the per-field events. Database routines open objConnection only when it is closed
' and close it again when they finish, so each call leaves it closed whatever state it started in.
' TextBox41 holds the current invoice key. Each body grid stamps it in column 1 of its rows, and
' the line and DDT choice lists are filtered on it. Changing TextBox41 rebuilds those lists.
' PreparaNuovo has to empty the grids before a document is loaded into them.
Imports System.Data.OleDb

Partial Public Class FatturePA12
    Inherits System.Windows.Forms.Form

    ' Print counters of the two print routines (PrintDocument1/2): lines to print and pages.
    Dim NumeroRighe, NumPagine As Integer
    ' The two files LegibFILE opens side by side.
    Dim oRead1, oRead2 As System.IO.StreamReader

    ''' <summary>
    ''' Amounts as the electronic invoice writes them: two decimals after a dot ("22" gives "22.00",
    ''' "26,4" gives "26.40"), the form the checks against "0.00", the summary SQL and the XML read.
    ''' Text that is not a number gives "0.00".
    ''' </summary>
    Private Function NumeroConDecimali(ByVal Numero As String) As String
        Dim Valore As Double
        ' The dot becomes a comma before parsing with the current culture, so "26.4" and "26,4"
        ' reach TryParse as the same text. Any text that fails to parse, empty text included,
        ' returns "0.00" at once.
        If Not Double.TryParse(Numero.Replace(".", ","), Valore) Then Return "0.00"
        ' The invariant culture always writes a dot whatever the Windows settings are, and "0.00"
        ' rounds to two places, so 3.456 gives "3.46" and 7 gives "7.00".
        Return Valore.ToString("0.00", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Lists the saved documents (DocFtPAPA12): column 0 the ID, 1 the number, 2 the year, as
    ''' LOADDOCUMENTO and Button30_Click read them.
    ''' </summary>
    Private Sub RiempiGrigliaDocumenti()
        ' The grid is cleared first, so calling this again reloads the list instead of adding a
        ' second copy of it.
        DataGridView20.Rows.Clear()
        Try
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            ' Rows come grouped by year and then by number, so each year's documents appear
            ' together in order.
            Dim cmd As New OleDbCommand("SELECT ID, Numero, Anno FROM DocFtPAPA12 ORDER BY Anno, Numero", objConnection)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            While dr.Read()
                ' The cell order (ID, number, year) must match the grid's columns, because
                ' LOADDOCUMENTO and Button30_Click read them by position.
                DataGridView20.Rows.Add(dr(0), dr(1), dr(2))
            End While
            dr.Close()
        Catch ex As Exception
            ' A failure is only appended to Error.log in the program folder, and the grid keeps
            ' whatever rows were added before it.
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Now.ToString & " - in Form " & Me.Name & " - Descrizione Tecnica: " & ex.Message & vbCrLf)
        End Try
        ' This sits after the Try, so the connection is also closed when an error has been logged.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Proposes the document number (TextBox75): the highest number of the invoices of the year of
    ''' the document date (TextBox74) in the series chosen in ComboBox66, plus one.
    ''' </summary>
    Private Sub numerofattura()
        ' The year defaults to the current one and is replaced only when TextBox74 starts with
        ' four numeric characters. Text such as "abc" or a box with fewer than four characters
        ' keeps the current year.
        Dim Anno As Integer = Now.Year
        If TextBox74.Text.Length >= 4 AndAlso IsNumeric(TextBox74.Text.Substring(0, 4)) Then Anno = CInt(TextBox74.Text.Substring(0, 4))
        Try
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            ' OleDb binds "?" by position, so the year must be added before the series, matching
            ' the order in the WHERE clause.
            Dim cmd As New OleDbCommand("SELECT max(Numero) FROM Fatture WHERE Anno=? AND Numerazione=?", objConnection)
            cmd.Parameters.AddWithValue("?", Anno)
            cmd.Parameters.AddWithValue("?", ComboBox66.Text)
            Dim Ultimo As Object = cmd.ExecuteScalar()
            ' MAX over no matching rows returns DBNull, so the first invoice of a year and series
            ' gets 1. If the highest stored number is 41, the proposal is 42.
            If IsDBNull(Ultimo) OrElse Ultimo Is Nothing Then
                TextBox75.Text = 1
            Else
                TextBox75.Text = CInt(Ultimo) + 1
            End If
        Catch ex As Exception
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Now.ToString & " - in Form " & Me.Name & " - Descrizione Tecnica: " & ex.Message & vbCrLf)
        End Try
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds both previews (plain text and XML) from the fields and the grids and shows them in
    ''' TextBox2 and TextBox172, which the save and the XML file take.
    ''' </summary>
    Private Sub AggiornaVisulizzazioni2()
        ' Both builders must run before the copies below, because the two text boxes take the
        ' VARTextbox2 and VARTextbox172 strings those builders leave.
        VisualizzazioneCiaro()
        VisualizzazioneXML()
        TextBox2.Text = VARTextbox2
        TextBox172.Text = VARTextbox172
    End Sub

    Private Sub AggiornaVisulizzazioni()
        ' This only forwards to AggiornaVisulizzazioni2, so both names rebuild the previews the
        ' same way.
        AggiornaVisulizzazioni2()
    End Sub

    ''' <summary>
    ''' Empties the body before a document is loaded, so CaricaDatiDocumento, which only adds
    ''' rows, does not append to the rows of the previous document.
    ''' </summary>
    Private Sub PreparaNuovo()
        ' DataGridView20, the list of saved documents, is not in this array, so it survives the
        ' reset.
        For Each Griglia As DataGridView In New DataGridView() {DataGridView1, DataGridView2, DataGridView3, DataGridView5, DataGridView6, DataGridView7, DataGridView8, DataGridView9, DataGridView10, DataGridView11, DataGridView12, DataGridView13, DataGridView14, DataGridView15, DataGridView16, DataGridView18, DataGridView19, DataGridView21, DataGridView22}
            Griglia.Rows.Clear()
        Next
        ' Clearing TextBox41 fires TextBox41_TextChanged, which rebuilds the line and DDT choice
        ' lists, now empty.
        TextBox41.Text = ""
    End Sub

    ''' <summary>
    ''' Lists the line numbers (DataGridView2 column 3) of the invoice in TextBox41 in the boxes
    ''' that choose the line a detail refers to, as AssegnaNumeroDDT does for the DDT numbers.
    ''' </summary>
    Private Sub AssegnaNumeroDettaglioLinea()
        ' All nine boxes receive the same line numbers, one box for each detail panel that refers
        ' to a line.
        Dim Scelte() As ComboBox = {ComboBox26, ComboBox27, ComboBox28, ComboBox56, ComboBox57, ComboBox58, ComboBox59, ComboBox60, ComboBox64}
        For Each Scelta As ComboBox In Scelte
            Scelta.Items.Clear()
        Next
        For riga = 0 To DataGridView2.RowCount - 1
            ' Only lines whose column 1 equals the current invoice key are offered. Lines of other
            ' invoices left in the grid are skipped.
            If DataGridView2.Item(1, riga).Value = TextBox41.Text Then
                For Each Scelta As ComboBox In Scelte
                    Scelta.Items.Add(DataGridView2.Item(3, riga).Value)
                Next
            End If
        Next
        For Each Scelta As ComboBox In Scelte
            ' The text is emptied so no stale choice remains selected, and the user has to pick a
            ' line again before adding a detail.
            Scelta.Text = ""
        Next
    End Sub

    ''' <summary>
    ''' Ticks the state boxes of the selected PdAPA12 (ID in TextBox367) and iPDAPA12 (ID in
    ''' TextBox373) from their rows.
    ''' </summary>
    Private Sub aggiornaCheck()
        Try
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            Dim cmd As New OleDbCommand("SELECT Zippato, Firmato, Marcato, Archiviato, Chiuso FROM PdAPA12 WHERE ID=?", objConnection)
            ' Val turns non-numeric text into 0, so with an empty TextBox367 no row normally
            ' matches and every box ends up unticked.
            cmd.Parameters.AddWithValue("?", Val(TextBox367.Text))
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            ' The boxes are listed in the same order as the SELECT columns, so box i is driven by
            ' column i.
            Dim Stato() As CheckBox = {CheckBox65, CheckBox66, CheckBox67, CheckBox68, CheckBox69}
            Dim Trovato As Boolean = dr.Read()
            For i = 0 To 4
                ' A box is ticked only when a row was found and its column holds exactly "SI". A
                ' missing row unticks all five.
                Stato(i).Checked = Trovato AndAlso dr(i).ToString = "SI"
            Next
            ' The first reader is closed before the second command runs on the same connection.
            dr.Close()
            cmd = New OleDbCommand("SELECT Firmato, Marcato, Archiviato FROM iPDAPA12 WHERE ID=?", objConnection)
            cmd.Parameters.AddWithValue("?", Val(TextBox373.Text))
            dr = cmd.ExecuteReader()
            ' The array is reused for the three iPDAPA12 boxes, matching the three columns of the
            ' second query.
            Stato = {CheckBox70, CheckBox71, CheckBox72}
            Trovato = dr.Read()
            For i = 0 To 2
                Stato(i).Checked = Trovato AndAlso dr(i).ToString = "SI"
            Next
            dr.Close()
        Catch ex As Exception
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Now.ToString & " - in Form " & Me.Name & " - Descrizione Tecnica: " & ex.Message & vbCrLf)
        End Try
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Marks the PdAPA12 whose ID is in TextBox367 as archived under the archive name asked for;
    ''' CancArchiviato undoes it.
    ''' </summary>
    Private Sub ArchiviaPdA()
        ' InputBox returns an empty string both for Cancel and for an empty entry, so either one
        ' ends up in the cancel branch.
        Dim NomeArchivio As String = InputBox("Inserire il nome dell'archivio.", "", "")
        If NomeArchivio = "" Then
            MsgBox("Operazione Annullata.", MsgBoxStyle.Information)
            Exit Sub
        End If
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' The parameters are positional: the archive name fills the first "?" and the ID from
        ' TextBox367 fills the second.
        Dim cmd As New OleDbCommand("UPDATE PdAPA12 SET NomeArchivio=?,Archiviato='SI' WHERE ID=?", objConnection)
        cmd.Parameters.AddWithValue("?", NomeArchivio)
        cmd.Parameters.AddWithValue("?", TextBox367.Text)
        ' The UPDATE runs through ExecuteScalar, and its return value is not used.
        cmd.ExecuteScalar()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    '--- Routines of the twin FatturePR12 for the same fields (reference data, DDT, vehicles) ---

    Private Sub AggiungiDatiContratto()
        ' The row is appended empty, and each cell is then set on the last row. Column 0 gets
        ' RowCount - 1, which is the new row's zero-based position.
        DataGridView8.Rows.Add(1)
        DataGridView8.Item(0, DataGridView8.RowCount - 1).Value = DataGridView8.RowCount - 1
        DataGridView8.Item(1, DataGridView8.RowCount - 1).Value = TextBox41.Text
        ' Column 2 is the line number chosen in ComboBox58, which Button3_Click requires to be
        ' non-empty.
        DataGridView8.Item(2, DataGridView8.RowCount - 1).Value = ComboBox58.Text
        DataGridView8.Item(3, DataGridView8.RowCount - 1).Value = TextBox103.Text
        DataGridView8.Item(4, DataGridView8.RowCount - 1).Value = TextBox102.Text
        DataGridView8.Item(5, DataGridView8.RowCount - 1).Value = TextBox101.Text
        DataGridView8.Item(6, DataGridView8.RowCount - 1).Value = TextBox100.Text
        DataGridView8.Item(7, DataGridView8.RowCount - 1).Value = TextBox99.Text
        ' After the insert, the two tab controls switch to the page where these rows are kept.
        TabControl9.SelectedTab = TabPage44
        TabControl3.SelectedTab = TabPage16
        MsgBox("Dati Inseriti.", MsgBoxStyle.Information)
    End Sub

    Private Sub AggiungiDatiConvenzione()
        ' This has the same layout as the contract data, with the line taken from ComboBox60 and
        ' the fields from TextBox109 down to TextBox105.
        DataGridView9.Rows.Add(1)
        DataGridView9.Item(0, DataGridView9.RowCount - 1).Value = DataGridView9.RowCount - 1
        DataGridView9.Item(1, DataGridView9.RowCount - 1).Value = TextBox41.Text
        DataGridView9.Item(2, DataGridView9.RowCount - 1).Value = ComboBox60.Text
        DataGridView9.Item(3, DataGridView9.RowCount - 1).Value = TextBox109.Text
        DataGridView9.Item(4, DataGridView9.RowCount - 1).Value = TextBox108.Text
        DataGridView9.Item(5, DataGridView9.RowCount - 1).Value = TextBox107.Text
        DataGridView9.Item(6, DataGridView9.RowCount - 1).Value = TextBox106.Text
        DataGridView9.Item(7, DataGridView9.RowCount - 1).Value = TextBox105.Text
        TabControl9.SelectedTab = TabPage44
        TabControl3.SelectedTab = TabPage17
        MsgBox("Dati Inseriti.", MsgBoxStyle.Information)
    End Sub

    Private Sub AggiungiDatiFattureCollegate()
        ' This has the same layout again, with the line from ComboBox59 and the linked-invoice
        ' fields from TextBox121 down to TextBox117.
        DataGridView11.Rows.Add(1)
        DataGridView11.Item(0, DataGridView11.RowCount - 1).Value = DataGridView11.RowCount - 1
        DataGridView11.Item(1, DataGridView11.RowCount - 1).Value = TextBox41.Text
        DataGridView11.Item(2, DataGridView11.RowCount - 1).Value = ComboBox59.Text
        DataGridView11.Item(3, DataGridView11.RowCount - 1).Value = TextBox121.Text
        DataGridView11.Item(4, DataGridView11.RowCount - 1).Value = TextBox120.Text
        DataGridView11.Item(5, DataGridView11.RowCount - 1).Value = TextBox119.Text
        DataGridView11.Item(6, DataGridView11.RowCount - 1).Value = TextBox118.Text
        DataGridView11.Item(7, DataGridView11.RowCount - 1).Value = TextBox117.Text
        TabControl9.SelectedTab = TabPage44
        TabControl3.SelectedTab = TabPage19
        MsgBox("Dati Inseriti.", MsgBoxStyle.Information)
    End Sub

    Private Sub AggiungiDatiRicezione()
        ' Receipt data use the same seven-column layout, with the line from ComboBox57.
        DataGridView10.Rows.Add(1)
        DataGridView10.Item(0, DataGridView10.RowCount - 1).Value = DataGridView10.RowCount - 1
        DataGridView10.Item(1, DataGridView10.RowCount - 1).Value = TextBox41.Text
        DataGridView10.Item(2, DataGridView10.RowCount - 1).Value = ComboBox57.Text
        DataGridView10.Item(3, DataGridView10.RowCount - 1).Value = TextBox115.Text
        DataGridView10.Item(4, DataGridView10.RowCount - 1).Value = TextBox114.Text
        DataGridView10.Item(5, DataGridView10.RowCount - 1).Value = TextBox113.Text
        DataGridView10.Item(6, DataGridView10.RowCount - 1).Value = TextBox112.Text
        DataGridView10.Item(7, DataGridView10.RowCount - 1).Value = TextBox111.Text
        TabControl9.SelectedTab = TabPage44
        TabControl3.SelectedTab = TabPage18
        MsgBox("Dati Inseriti.", MsgBoxStyle.Information)
    End Sub

    Private Sub AggiungiDatiSAL()
        ' A SAL row carries only the phase number. TextBox123_Leave has already reduced it to a
        ' whole number or emptied it.
        DataGridView12.Rows.Add(1)
        DataGridView12.Item(0, DataGridView12.RowCount - 1).Value = DataGridView12.RowCount - 1
        DataGridView12.Item(1, DataGridView12.RowCount - 1).Value = TextBox41.Text
        DataGridView12.Item(2, DataGridView12.RowCount - 1).Value = TextBox123.Text
        TabControl9.SelectedTab = TabPage44
        TabControl3.SelectedTab = TabPage20
        MsgBox("Dati Inseriti.", MsgBoxStyle.Information)
    End Sub

    Private Sub AggiungiDatiVeicoli()
        ' Vehicle data hold one date and one value per invoice. Button19_Click makes sure only one
        ' such row exists for each TextBox41.
        DataGridView19.Rows.Add(1)
        DataGridView19.Item(0, DataGridView19.RowCount - 1).Value = DataGridView19.RowCount - 1
        DataGridView19.Item(1, DataGridView19.RowCount - 1).Value = TextBox41.Text
        DataGridView19.Item(2, DataGridView19.RowCount - 1).Value = TextBox187.Text
        DataGridView19.Item(3, DataGridView19.RowCount - 1).Value = TextBox185.Text
        TabControl9.SelectedTab = TabPage44
        TabControl3.SelectedTab = TabPage8
        MsgBox("Dati Inseriti.", MsgBoxStyle.Information)
    End Sub

    Private Sub AggiungiDDT()
        DataGridView13.Rows.Add(1)
        DataGridView13.Item(0, DataGridView13.RowCount - 1).Value = DataGridView13.RowCount - 1
        DataGridView13.Item(1, DataGridView13.RowCount - 1).Value = TextBox41.Text
        ' Column 0 is the zero-based row index and column 2 the one-based DDT number. For example,
        ' the third row gets ID 2 and number 3. Neither is recalculated when a row is removed; a
        ' new DDT number follows the highest number already in the grid.
        DataGridView13.Item(2, DataGridView13.RowCount - 1).Value = ProssimoNumeroDDT()
        ' Columns 3 to 5 hold the DDT number text, its date and the optional line reference from
        ' ComboBox64, which may be empty.
        DataGridView13.Item(3, DataGridView13.RowCount - 1).Value = TextBox129.Text
        DataGridView13.Item(4, DataGridView13.RowCount - 1).Value = TextBox127.Text
        DataGridView13.Item(5, DataGridView13.RowCount - 1).Value = ComboBox64.Text
        TabControl9.SelectedTab = TabPage45
        TabControl4.SelectedTab = TabPage21
        MsgBox("Dati Inseriti.", MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' The highest numeric value in column 2 is taken across all rows, whatever invoice they belong
    ''' to. Numbers 1, 2 and 5 give 6, and an empty grid gives 1.
    ''' </summary>
    Private Function ProssimoNumeroDDT() As Integer
        Dim massimo As Integer = 0
        Dim n As Integer
        For riga = 0 To DataGridView13.RowCount - 1
            ' Convert.ToString turns an empty cell into "", which TryParse rejects, so blank or
            ' non-numeric cells are skipped.
            If Integer.TryParse(Convert.ToString(DataGridView13.Item(2, riga).Value), n) AndAlso n > massimo Then
                massimo = n
            End If
        Next
        Return massimo + 1
    End Function

    Private Sub AssegnaNumeroDDT()
        Dim numeroDDT As Integer = 0
        ' The list is rebuilt from scratch with only the DDTs of the current invoice, so DDTs of a
        ' changed or cleared TextBox41 drop out.
        ComboBox25.Items.Clear()
        For riga = 0 To DataGridView13.RowCount - 1
            If DataGridView13.Item(1, riga).Value = TextBox41.Text Then
                numeroDDT = DataGridView13.Item(2, riga).Value
                ComboBox25.Items.Add(numeroDDT)
            End If
        Next
        Try
            ' This selects the item at the index given by SelectionStart. When that index has no
            ' item, for example with an empty list, the setter throws and the catch empties the
            ' text.
            ComboBox25.SelectedIndex = ComboBox25.SelectionStart
        Catch ex As Exception
            ComboBox25.Text = ""
        End Try
    End Sub

    Private Sub Button18_Click(sender As Object, e As EventArgs) Handles Button18.Click
        'Aggiunta Dati Vettori
        If ComboBox25.Text <> "" Then
            AggiungiDatiVettore()
            ResetDatiVettore()
        Else
            MsgBox("Nessun DDT Selezionato!", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub Button19_Click(sender As Object, e As EventArgs) Handles Button19.Click
        'Aggiunta DatiVeicoli
        If TextBox187.Text <> "AAAA-MM-GG" And TextBox185.Text <> "" Then
            If FattibilitaInserimentoDatiVeicoli() = True Then
                AggiungiDatiVeicoli()
                ResetDatiVeicoli()
            Else
                If MsgBox("I Dati Veicoli della fattura " & TextBox41.Text & " risultano già inseriti." & vbCrLf & "Sovrascrivere i dati?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    ' The loop runs backwards so that RemoveAt does not shift rows it has not
                    ' visited yet. Going forwards, after removing row 1, the old row 2 would move
                    ' to index 1 and be skipped.
                    For x = DataGridView19.RowCount - 1 To 0 Step -1
                        If DataGridView19.Item(1, x).Value = TextBox41.Text Then
                            DataGridView19.Rows.RemoveAt(x)
                        End If
                    Next
                    ' After the old rows of this invoice are gone, the new row goes in exactly as
                    ' in the first branch.
                    AggiungiDatiVeicoli()
                    ResetDatiVeicoli()
                End If
            End If
        Else
            MsgBox("Dati insufficienti per l'inserimento.", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        'Aggiunta Dati Contratto
        If ComboBox58.Text <> "" Then
            AggiungiDatiContratto()
            ResetDatiContratto()
        Else
            MsgBox("Nessuna Linea Selezionata!", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        'Aggiunta Dati Convenzione
        If ComboBox60.Text <> "" Then
            AggiungiDatiConvenzione()
            ResetDatiConvenzione()
        Else
            MsgBox("Nessuna Linea Selezionata!", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        'Aggiunta Dati Ricezione
        If ComboBox57.Text <> "" Then
            AggiungiDatiRicezione()
            ResetDatiRicezione()
        Else
            MsgBox("Nessuna Linea Selezionata!", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        'Aggiunta Dati Fatture Collegate
        If ComboBox59.Text <> "" Then
            AggiungiDatiFattureCollegate()
            ResetDatiFattureCollegate()
        Else
            MsgBox("Nessuna Linea Selezionata!", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        'Aggiunta Dati SAL
        If TextBox123.Text <> "" Then
            AggiungiDatiSAL()
            ' SAL has no reset routine, so the phase box is emptied here directly.
            TextBox123.Text = ""
        Else
            MsgBox("Nessuna Fase Indicata!" & vbCrLf & "(Inserire un numero progressivo che identifica la fase di avanzamento.", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        'Aggiunta DDT
        If TextBox129.Text <> "" AndAlso TextBox127.Text <> "AAAA-MM-GG" Then
            AggiungiDDT()
            ResetDDT()
            ' The list is refreshed after the add, so the new DDT can be chosen at once in
            ' ComboBox25 for carrier data.
            AssegnaNumeroDDT()
        Else
            MsgBox("Dati insufficienti!", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub Button54_Click(sender As Object, e As EventArgs) Handles Button54.Click
        ' ComboBox64 ignores typed keys, so this button is the only way to remove a line reference
        ' once one has been chosen.
        ComboBox64.Text = ""
    End Sub

    Private Sub CheckBox26_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox26.CheckedChanged
        If CheckBox26.Checked Then
            ' The panel's fields can be edited only while the box is ticked.
            Panel55.Enabled = True
        Else
            Panel55.Enabled = False
        End If
    End Sub

    Private Sub CheckBox49_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox49.CheckedChanged
        If CheckBox49.Checked Then
            Panel109.Enabled = True
        Else
            Panel109.Enabled = False
        End If
    End Sub

    Private Sub ComboBox25_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox25.SelectedIndexChanged

    End Sub

    Private Sub ComboBox64_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox64.KeyPress
        ' Every key is swallowed, so the line reference can only come from the list.
        e.Handled = True
    End Sub

    Private Sub ComboBox64_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox64.SelectedIndexChanged

    End Sub

    '<-Sezione Fattura Elettronica->
    '<-Gestione DatiTerzi->
    Private Sub DataGridView10_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView10.CellMouseDown
        ' The row removed is the grid's current row, whose ID the message shows. The guard skips
        ' the prompt when the grid has no current row.
        If e.Button = MouseButtons.Right AndAlso DataGridView10.CurrentRow IsNot Nothing Then
            If MsgBox("ATTENZIONE!!!" & vbCrLf & "Eliminare Dati Ricezione ID_Riga " & DataGridView10.Item(0, DataGridView10.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                DataGridView10.Rows.RemoveAt(DataGridView10.CurrentRow.Index)
            End If
        End If
    End Sub

    Private Sub DataGridView11_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView11.CellMouseDown
        If e.Button = MouseButtons.Right AndAlso DataGridView11.CurrentRow IsNot Nothing Then
            If MsgBox("ATTENZIONE!!!" & vbCrLf & "Eliminare Dati Fatture Collegate ID_Riga " & DataGridView11.Item(0, DataGridView11.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                DataGridView11.Rows.RemoveAt(DataGridView11.CurrentRow.Index)
            End If
        End If
    End Sub

    Private Sub DataGridView12_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView12.CellMouseDown
        If e.Button = MouseButtons.Right AndAlso DataGridView12.CurrentRow IsNot Nothing Then
            If MsgBox("ATTENZIONE!!!" & vbCrLf & "Eliminare Dati SAL ID_Riga " & DataGridView12.Item(0, DataGridView12.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                DataGridView12.Rows.RemoveAt(DataGridView12.CurrentRow.Index)
            End If
        End If
    End Sub

    Private Sub DataGridView13_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView13.CellMouseDown
        If e.Button = MouseButtons.Right AndAlso DataGridView13.CurrentRow IsNot Nothing Then
            If MsgBox("ATTENZIONE!!!" & vbCrLf & "Eliminare il DDT ID_Riga " & DataGridView13.Item(0, DataGridView13.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                DataGridView13.Rows.RemoveAt(DataGridView13.CurrentRow.Index)
                ' Remaining DDTs keep their numbers. Only the choice list is rebuilt, so the
                ' deleted DDT can no longer be picked.
                AssegnaNumeroDDT()
            End If
        End If
    End Sub

    Private Sub DataGridView19_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView19.CellMouseDown
        If e.Button = MouseButtons.Right AndAlso DataGridView19.CurrentRow IsNot Nothing Then
            If MsgBox("ATTENZIONE!!!" & vbCrLf & "Eliminare Dati Veicoli ID_Riga " & DataGridView19.Item(0, DataGridView19.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                DataGridView19.Rows.RemoveAt(DataGridView19.CurrentRow.Index)
            End If
        End If
    End Sub

    Private Sub DateTimePicker12_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker12.ValueChanged
        Dim mese As String = ""
        Dim giorno As String = ""
        ' Month and day are padded by hand to two digits, so month 3 and day 5 give "-03-05" after
        ' the year, in the AAAA-MM-GG shape the other fields use.
        If DateTimePicker12.Value.Month < 10 Then
            mese = "0"
        End If
        If DateTimePicker12.Value.Day < 10 Then
            giorno = "0"
        End If
        TextBox127.Text = DateTimePicker12.Value.Year & "-" & mese & DateTimePicker12.Value.Month & "-" & giorno & DateTimePicker12.Value.Day
    End Sub

    Private Sub DateTimePicker13_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker13.ValueChanged
        Dim mese As String = ""
        Dim giorno As String = ""
        If DateTimePicker13.Value.Month < 10 Then
            mese = "0"
        End If
        If DateTimePicker13.Value.Day < 10 Then
            giorno = "0"
        End If
        ' The same padding is used for TextBox154.
        TextBox154.Text = DateTimePicker13.Value.Year & "-" & mese & DateTimePicker13.Value.Month & "-" & giorno & DateTimePicker13.Value.Day
    End Sub

    Private Sub DateTimePicker14_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker14.ValueChanged
        Dim mese As String = ""
        Dim giorno As String = ""
        If DateTimePicker14.Value.Month < 10 Then
            mese = "0"
        End If
        If DateTimePicker14.Value.Day < 10 Then
            giorno = "0"
        End If
        ' The same padding fills TextBox144, which ResetDatiVettore restores to "AAAA-MM-GG".
        TextBox144.Text = DateTimePicker14.Value.Year & "-" & mese & DateTimePicker14.Value.Month & "-" & giorno & DateTimePicker14.Value.Day
    End Sub

    ''' <summary>
    ''' The function returns True only when no vehicle row belongs to the current invoice. With no
    ''' declared type it returns an Object, which Button19_Click compares with True.
    ''' </summary>
    Function FattibilitaInserimentoDatiVeicoli()
        For x = 0 To DataGridView19.RowCount - 1
            If DataGridView19.Item(1, x).Value = TextBox41.Text Then
                Return False
            End If
        Next
        Return True
    End Function

    Private Sub ResetDatiContratto()
        Try
            ' The same SelectionStart selection as in AssegnaNumeroDDT is used here, and the box
            ' is emptied when the index has no item.
            ComboBox58.SelectedIndex = ComboBox58.SelectionStart
        Catch ex As Exception
            ComboBox58.Text = ""
        End Try
        ' The placeholders go back into the boxes, so the next entry starts from the shapes the
        ' user is expected to follow.
        TextBox103.Text = "AAAA-NN"
        TextBox102.Text = "AAAA-MM-GG"
        TextBox101.Text = ""
        TextBox100.Text = ""
        TextBox99.Text = ""
    End Sub

    Private Sub ResetDatiConvenzione()
        Try
            ComboBox60.SelectedIndex = ComboBox60.SelectionStart
        Catch ex As Exception
            ComboBox60.Text = ""
        End Try
        TextBox109.Text = "AAAA-NN"
        TextBox108.Text = "AAAA-MM-GG"
        TextBox107.Text = ""
        TextBox106.Text = ""
        TextBox105.Text = ""
    End Sub

    Private Sub ResetDatiFattureCollegate()
        Try
            ComboBox59.SelectedIndex = ComboBox59.SelectionStart
        Catch ex As Exception
            ComboBox59.Text = ""
        End Try
        TextBox121.Text = "AAAA-NN"
        TextBox120.Text = "AAAA-MM-GG"
        TextBox119.Text = ""
        TextBox118.Text = ""
        TextBox117.Text = ""
    End Sub

    Private Sub ResetDatiRicezione()
        Try
            ComboBox57.SelectedIndex = ComboBox57.SelectionStart
        Catch ex As Exception
            ComboBox57.Text = ""
        End Try
        TextBox115.Text = "AAAA-NN"
        TextBox114.Text = "AAAA-MM-GG"
        TextBox113.Text = ""
        TextBox112.Text = ""
        TextBox111.Text = ""
    End Sub

    Private Sub ResetDatiVeicoli()
        ' The date placeholder is restored, which Button19_Click treats as a missing date.
        TextBox187.Text = "AAAA-MM-GG"
        TextBox185.Text = ""
    End Sub

    Private Sub ResetDatiVettore()
        Try
            ' The DDT choice is reset first, and then every carrier field is emptied or given back
            ' its placeholder.
            ComboBox25.SelectedIndex = ComboBox25.SelectionStart
        Catch ex As Exception
            ComboBox25.Text = ""
        End Try
        ComboBox17.Text = ""
        TextBox133.Text = ""
        TextBox132.Text = ""
        TextBox131.Text = ""
        TextBox130.Text = ""
        TextBox128.Text = ""
        TextBox126.Text = ""
        TextBox124.Text = ""
        TextBox135.Text = ""
        TextBox136.Text = ""
        TextBox137.Text = ""
        TextBox138.Text = ""
        TextBox139.Text = ""
        TextBox140.Text = ""
        TextBox141.Text = ""
        TextBox142.Text = ""
        ' Date-and-time fields use the longer "AAAA-MM-GGTHH:MM:SS" placeholder.
        TextBox143.Text = "AAAA-MM-GGTHH:MM:SS"
        TextBox144.Text = "AAAA-MM-GG"
        TextBox145.Text = ""
        TextBox152.Text = ""
        TextBox151.Text = ""
        TextBox150.Text = ""
        TextBox149.Text = ""
        TextBox148.Text = ""
        Try
            ComboBox65.SelectedIndex = ComboBox65.SelectionStart
        Catch ex As Exception
            ComboBox65.Text = ""
        End Try
        TextBox146.Text = "AAAA-MM-GGTHH:MM:SS"
    End Sub

    Private Sub ResetDDT()
        TextBox129.Text = ""
        ' The DDT date goes back to the placeholder that Button8_Click rejects.
        TextBox127.Text = "AAAA-MM-GG"
        Try
            ComboBox64.SelectedIndex = ComboBox64.SelectionStart
        Catch ex As Exception
            ComboBox64.Text = ""
        End Try
    End Sub

    Private Sub TextBox123_Leave(sender As Object, e As EventArgs) Handles TextBox123.Leave
        ' Non-numeric text is emptied, so Button7_Click reports that no phase was given.
        If Not IsNumeric(TextBox123.Text) Then
            TextBox123.Text = ""
        Else
            ' Int keeps only the integer part, so 4.9 becomes 4 and the phase stays a whole
            ' number.
            TextBox123.Text = Int(TextBox123.Text).ToString
        End If
    End Sub

    Private Sub TextBox123_TextChanged(sender As Object, e As EventArgs) Handles TextBox123.TextChanged

    End Sub

    Private Sub TextBox127_Enter(sender As Object, e As EventArgs) Handles TextBox127.Enter
        ' The placeholder is cleared on entry, so the user types into an empty box.
        If TextBox127.Text = "AAAA-MM-GG" Then
            TextBox127.Text = ""
        End If
    End Sub

    Private Sub TextBox127_Leave(sender As Object, e As EventArgs) Handles TextBox127.Leave
        ' An empty box gets the placeholder back when focus leaves, which keeps Button8_Click's
        ' check meaningful.
        If TextBox127.Text = "" Then
            TextBox127.Text = "AAAA-MM-GG"
        End If
    End Sub

    Private Sub TextBox127_TextChanged(sender As Object, e As EventArgs) Handles TextBox127.TextChanged

    End Sub

    Private Sub TextBox145_TextChanged(sender As Object, e As EventArgs) Handles TextBox145.TextChanged

    End Sub

    '--- Body of the invoice: each add button puts one row of its panel's fields into its grid, in
    '--- the column order CaricaDatiDocumento loads (column 0 the row's position, column 1 TextBox41).

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        'Aggiunta Dati Generali
        If TextBox41.Text <> "" And ComboBox11.Text <> "" And TextBox74.Text <> "" And TextBox75.Text <> "" Then
            ' Column 0 takes RowCount as it stands before the add, which is the zero-based
            ' position the new row gets.
            DataGridView1.Rows.Add(DataGridView1.RowCount, TextBox41.Text, ComboBox11.Text, ComboBox12.Text, TextBox74.Text, TextBox75.Text, TextBox339.Text,
                                   ComboBox13.Text, TextBox76.Text, TextBox77.Text, ComboBox14.Text, TextBox79.Text, TextBox87.Text, TextBox90.Text, TextBox91.Text, TextBox92.Text)
            MsgBox("Dati Inseriti.", MsgBoxStyle.Information)
        Else
            MsgBox("Dati insufficienti per l'inserimento.", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        'Aggiunta Cassa Previdenziale
        If ComboBox16.Text <> "" Then
            ' The type stored is VARCombobox16, while the check is made on the text of ComboBox16.
            DataGridView5.Rows.Add(DataGridView5.RowCount, TextBox41.Text, VARCombobox16, TextBox83.Text, TextBox82.Text, TextBox81.Text, TextBox84.Text, ComboBox15.Text, TextBox85.Text, TextBox86.Text)
            MsgBox("Dati Inseriti.", MsgBoxStyle.Information)
        Else
            MsgBox("Indicare il Tipo Cassa!", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        'Aggiunta Sconto/Maggiorazione del documento
        If ComboBox18.Text <> "" Then
            ' Column 2 holds the discount or surcharge type, and columns 3 and 4 hold the values
            ' from TextBox88 and TextBox89.
            DataGridView6.Rows.Add(DataGridView6.RowCount, TextBox41.Text, ComboBox18.Text, TextBox88.Text, TextBox89.Text)
            MsgBox("Dati Inseriti.", MsgBoxStyle.Information)
        Else
            MsgBox("Indicare la Tipologia!", MsgBoxStyle.Critical)
        End If
    End Sub

    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        'Aggiunta Linea: column 2 is the key the loader builds (IDFatt-position), columns 16 to 23
        'the line's share of the VAT summary.
        If TextBox41.Text <> "" And TextBox167.Text <> "" And TextBox156.Text <> "" Then
            ' If TextBox41 is "7" and the grid already has 3 rows, column 0 gets 3 and column 2
            ' gets "7-3".
            DataGridView2.Rows.Add(DataGridView2.RowCount, TextBox41.Text, TextBox41.Text & "-" & DataGridView2.RowCount, TextBox167.Text, ComboBox19.Text, TextBox156.Text, TextBox157.Text, TextBox158.Text, TextBox159.Text, TextBox161.Text, TextBox162.Text, TextBox165.Text, TextBox166.Text, ComboBox22.Text, TextBox168.Text, TextBox160.Text, TextBox183.Text, TextBox178.Text, TextBox182.Text, TextBox181.Text, TextBox180.Text, TextBox177.Text, ComboBox29.Text, TextBox179.Text)
            TabControl9.SelectedTab = TabPage46
            ' The detail panels offer the new line number.
            AssegnaNumeroDettaglioLinea()
            MsgBox("Dati Inseriti.", MsgBoxStyle.Information)
        Else
            MsgBox("Dati insufficienti per l'inserimento. (Fattura;Numero linea;Descrizione)", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        'Aggiunta Codice Articolo
        If ComboBox26.Text <> "" Then
            ' The article code is added only once a line is selected in ComboBox26.
            AggiungiCodiceArticolo()
        Else
            MsgBox("Nessuna Linea Selezionata!", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        'Aggiunta Dati Ordine Acquisto
        If ComboBox56.Text <> "" Then
            ' The purchase-order row keeps the chosen line in column 2, followed by the five order
            ' fields.
            DataGridView7.Rows.Add(DataGridView7.RowCount, TextBox41.Text, ComboBox56.Text, TextBox94.Text, TextBox95.Text, TextBox96.Text, TextBox97.Text, TextBox98.Text)
            TabControl9.SelectedTab = TabPage44
            MsgBox("Dati Inseriti.", MsgBoxStyle.Information)
        Else
            MsgBox("Nessuna Linea Selezionata!", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub Button24_Click(sender As Object, e As EventArgs) Handles Button24.Click
        ' CaricaDatiIntestazioneCP reads on the open connection and closes it.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        CaricaDatiIntestazioneCP()
    End Sub

    ''' <summary>
    ''' The hidden buttons and choices of the form that no code of the program gives a job: they stay
    ''' hidden and do nothing.
    ''' </summary>
    Private Sub PulsantiSenzaFunzione_Click(sender As Object, e As EventArgs) Handles Button16.Click, Button17.Click, Button25.Click, Button26.Click, Button27.Click, Button28.Click, Button91.Click, Button93.Click, Button94.Click, Button95.Click, Button96.Click, Button97.Click, Button98.Click, RadioButton11.CheckedChanged, RadioButton12.CheckedChanged

    End Sub

    Private Sub ComboBox31_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox31.SelectedIndexChanged
        ' The payment method code (MP01...) of the chosen item is what the payment row stores.
        Try
            ' Substring throws when the text is shorter than four characters, an empty box for
            ' example, and the catch then empties the code.
            TextBox125.Text = ComboBox31.Text.Substring(0, 4)
        Catch ex As Exception
            TextBox125.Text = ""
        End Try
    End Sub

    Private Sub ComboBox14_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox14.SelectedIndexChanged
        ' The description is looked up again at every selection change, and an unknown code leaves
        ' the box empty.
        TextBox78.Text = RicavaDescrizioneCausale(ComboBox14.Text)
    End Sub

    ''' <summary>
    ''' The description of a payment reason of a withholding (Modello770S), "" for an unknown code.
    ''' </summary>
    Public Function RicavaDescrizioneCausale(ByVal codice As String) As String
        Dim Descrizione As String = ""
        ' This lookup uses objConnectionFTPA, not objConnection, and closes it again before
        ' returning.
        If objConnectionFTPA.State = ConnectionState.Closed Then objConnectionFTPA.Open()
        Dim cmd As New OleDbCommand("SELECT DESCRIZIONE FROM Modello770S WHERE CODICE=?", objConnectionFTPA)
        ' OleDb ignores the parameter name and binds by position, so this value fills the single
        ' "?".
        cmd.Parameters.AddWithValue("@CODICE", codice)
        Dim dr As OleDbDataReader = cmd.ExecuteReader()
        ' Only the first matching row is read. With no match, the description stays "".
        If dr.Read() Then Descrizione = dr(0).ToString
        dr.Close()
        If objConnectionFTPA.State = ConnectionState.Open Then objConnectionFTPA.Close()
        Return Descrizione
    End Function

    '--- Countries of the header parties: the code goes to the previews, its name beside the box ---

    Private Sub ComboBox6_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox6.SelectedIndexChanged
        ' The code is kept in VARCombobox6 for the previews, while the box beside it shows the
        ' name that RicavaPaese returns.
        VARCombobox6 = ComboBox6.Text
        TextBox42.Text = RicavaPaese(ComboBox6.Text)
    End Sub

    Private Sub ComboBox7_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox7.SelectedIndexChanged
        VARCombobox7 = ComboBox7.Text
        TextBox58.Text = RicavaPaese(ComboBox7.Text)
    End Sub

    Private Sub ComboBox8_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox8.SelectedIndexChanged
        VARCombobox8 = ComboBox8.Text
        ' As for the seller's seat (ComboBox3), the province is asked only in Italy.
        If ComboBox8.Text <> "IT" Then
            TextBox59.Enabled = False
        Else
            TextBox59.Enabled = True
        End If
    End Sub

    Private Sub ComboBox9_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox9.SelectedIndexChanged
        VARCombobox9 = ComboBox9.Text
        TextBox71.Text = RicavaPaese(ComboBox9.Text)
    End Sub

    Private Sub ComboBox34_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox34.SelectedIndexChanged
        VARCombobox34 = ComboBox34.Text
        TextBox223.Text = RicavaPaese(ComboBox34.Text)
    End Sub

    Private Sub ComboBox10_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox10.SelectedIndexChanged
        ' For this country, only the code is stored, and no name is looked up.
        VARCombobox10 = ComboBox10.Text
    End Sub

    Private Sub ComboBoxPaese_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox6.KeyPress, ComboBox7.KeyPress, ComboBox8.KeyPress, ComboBox9.KeyPress, ComboBox17.KeyPress
        ' Each typed character is replaced by the character whose code Maius returns for it, and
        ' ComboBox17 is handled the same way.
        e.KeyChar = Convert.ToChar(Maius(Asc(e.KeyChar))).ToString
    End Sub

    Private Sub ComboBoxElenco_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox10.KeyPress, ComboBox22.KeyPress, ComboBox24.KeyPress, ComboBox25.KeyPress, ComboBox26.KeyPress, ComboBox27.KeyPress, ComboBox28.KeyPress, ComboBox29.KeyPress, ComboBox30.KeyPress, ComboBox56.KeyPress, ComboBox57.KeyPress, ComboBox58.KeyPress, ComboBox59.KeyPress, ComboBox60.KeyPress
        ' The value comes only from the list, as for ComboBox64.
        e.Handled = True
    End Sub

    Private Sub ComboBoxCorpo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox17.SelectedIndexChanged, ComboBox19.SelectedIndexChanged, ComboBox22.SelectedIndexChanged, ComboBox24.SelectedIndexChanged, ComboBox26.SelectedIndexChanged, ComboBox27.SelectedIndexChanged, ComboBox28.SelectedIndexChanged, ComboBox29.SelectedIndexChanged, ComboBox30.SelectedIndexChanged

    End Sub

    '--- Radio buttons: person or company, the fields of the other one are closed ---

    Private Sub RadioButton5_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton5.CheckedChanged
        ' Only the newly checked button acts. Its partner's handler runs for its own check and
        ' sets the opposite state, so the two always leave one set of fields open.
        If RadioButton5.Checked Then
            TextBox54.Enabled = True
            TextBox53.Enabled = False
            TextBox52.Enabled = False
        End If
    End Sub

    Private Sub RadioButton6_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton6.CheckedChanged
        If RadioButton6.Checked Then
            TextBox54.Enabled = False
            TextBox53.Enabled = True
            TextBox52.Enabled = True
        End If
    End Sub

    Private Sub RadioButton7_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton7.CheckedChanged
        ' This is the same pairing for the second party, with RadioButton8 as its partner.
        If RadioButton7.Checked Then
            TextBox68.Enabled = True
            TextBox67.Enabled = False
            TextBox66.Enabled = False
        End If
    End Sub

    Private Sub RadioButton8_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton8.CheckedChanged
        If RadioButton8.Checked Then
            TextBox68.Enabled = False
            TextBox67.Enabled = True
            TextBox66.Enabled = True
        End If
    End Sub

    Private Sub RadioButton9_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton9.CheckedChanged
        ' This is the same pairing for the carrier's fields, with RadioButton10 as its partner.
        If RadioButton9.Checked Then
            TextBox131.Enabled = True
            TextBox130.Enabled = False
            TextBox128.Enabled = False
        End If
    End Sub

    Private Sub RadioButton10_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton10.CheckedChanged
        If RadioButton10.Checked Then
            TextBox131.Enabled = False
            TextBox130.Enabled = True
            TextBox128.Enabled = True
        End If
    End Sub

    Private Sub RadioButton13_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton13.CheckedChanged
        ' This is the same pairing for TextBox220 to TextBox218, with RadioButton14 as its
        ' partner.
        If RadioButton13.Checked Then
            TextBox220.Enabled = True
            TextBox219.Enabled = False
            TextBox218.Enabled = False
        End If
    End Sub

    Private Sub RadioButton14_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton14.CheckedChanged
        If RadioButton14.Checked Then
            TextBox220.Enabled = False
            TextBox219.Enabled = True
            TextBox218.Enabled = True
        End If
    End Sub

    '--- Check boxes: each one opens its panel ---

    Private Sub CheckBox13_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox13.CheckedChanged
        ' The panel follows the box both ways, so unticking it closes the panel again.
        Panel25.Enabled = CheckBox13.Checked
    End Sub

    Private Sub CheckBox14_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox14.CheckedChanged
        Panel26.Enabled = CheckBox14.Checked
    End Sub

    Private Sub CheckBox15_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox15.CheckedChanged
        Panel27.Enabled = CheckBox15.Checked
    End Sub

    Private Sub CheckBox16_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox16.CheckedChanged
        Panel28.Enabled = CheckBox16.Checked
    End Sub

    Private Sub CheckBox17_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox17.CheckedChanged
        Panel29.Enabled = CheckBox17.Checked
    End Sub

    Private Sub CheckBox18_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox18.CheckedChanged
        Panel7.Enabled = CheckBox18.Checked
    End Sub

    Private Sub CheckBox19_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox19.CheckedChanged
        Panel18.Enabled = CheckBox19.Checked
    End Sub

    Private Sub CheckBox20_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox20.CheckedChanged
        ' The carrier's name (Panel30) and codes (Panel31) go together.
        Panel30.Enabled = CheckBox20.Checked
        ' Both carrier panels follow the same box together.
        Panel31.Enabled = CheckBox20.Checked
    End Sub

    '--- Amounts: the "0.00" a reset leaves is cleared on entry, two decimals on leaving ---

    Private Sub Importo_Enter(sender As Object, e As EventArgs) Handles TextBox76.Enter, TextBox77.Enter, TextBox79.Enter, TextBox81.Enter, TextBox82.Enter, TextBox83.Enter, TextBox84.Enter, TextBox87.Enter, TextBox88.Enter, TextBox89.Enter, TextBox90.Enter, TextBox157.Enter, TextBox162.Enter, TextBox163.Enter, TextBox164.Enter, TextBox166.Enter, TextBox169.Enter, TextBox177.Enter, TextBox180.Enter, TextBox190.Enter, TextBox200.Enter, TextBox202.Enter
        ' The handler is shared, so sender is read late-bound. Only the exact reset value "0.00"
        ' is cleared; any other amount stays for editing.
        If sender.Text = "0.00" Then sender.Text = ""
    End Sub

    Private Sub Importo_Leave(sender As Object, e As EventArgs) Handles TextBox76.Leave, TextBox77.Leave, TextBox79.Leave, TextBox81.Leave, TextBox82.Leave, TextBox83.Leave, TextBox84.Leave, TextBox87.Leave, TextBox88.Leave, TextBox89.Leave, TextBox90.MouseLeave, TextBox157.Leave, TextBox162.Leave, TextBox163.Leave, TextBox164.Leave, TextBox165.Leave, TextBox166.Leave, TextBox169.Leave, TextBox177.Leave, TextBox180.Leave, TextBox181.Leave
        ' On leaving, "7" becomes "7.00" and text that is not a number becomes "0.00".
        sender.Text = NumeroConDecimali(sender.Text)
    End Sub

    ''' <summary>
    ''' The fields of the body reach the previews through their grids, when added: a change of the
    ''' text alone changes nothing (VisualizzazioneXML would only warn again at each key while the
    ''' tax regime is empty).
    ''' </summary>
    Private Sub CampoCorpo_Changed(sender As Object, e As EventArgs) Handles TextBox76.TextChanged, TextBox77.TextChanged, TextBox81.TextChanged, TextBox82.TextChanged, TextBox83.TextChanged, TextBox84.TextChanged, TextBox79.TextChanged, TextBox87.TextChanged, TextBox88.TextChanged, TextBox89.TextChanged, TextBox90.TextChanged, TextBox157.TextChanged, TextBox162.TextChanged, TextBox163.TextChanged, TextBox164.TextChanged, TextBox165.TextChanged, TextBox166.TextChanged, TextBox168.TextChanged, TextBox169.TextChanged, TextBox177.TextChanged, TextBox178.TextChanged, TextBox179.TextChanged, TextBox180.TextChanged, TextBox181.TextChanged, TextBox168.Leave

    End Sub

    '--- Dates and codes of the header ---

    Private Sub TextBox4_Enter(sender As Object, e As EventArgs) Handles TextBox4.Enter
        ' The "NNNN-AAAA" placeholder is cleared on entry and put back on leaving when nothing was
        ' typed.
        If TextBox4.Text = "NNNN-AAAA" Then TextBox4.Text = ""
    End Sub

    Private Sub TextBox4_Leave(sender As Object, e As EventArgs) Handles TextBox4.Leave
        If TextBox4.Text = "" Then TextBox4.Text = "NNNN-AAAA"
    End Sub

    Private Sub TextBox6_Enter(sender As Object, e As EventArgs) Handles TextBox6.Enter

    End Sub

    Private Sub TextBox6_Leave(sender As Object, e As EventArgs) Handles TextBox6.Leave
        ' The code is stored in upper case whatever case was typed.
        TextBox6.Text = TextBox6.Text.ToUpper
    End Sub

    Private Sub TextBox41_TextChanged(sender As Object, e As EventArgs) Handles TextBox41.TextChanged
        ' The line and DDT numbers offered by the detail panels are those of this invoice.
        AssegnaNumeroDettaglioLinea()
        AssegnaNumeroDDT()
    End Sub

    Private Sub DataGridView4_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView4.CellClick, DataGridView4.CellContentClick

    End Sub

    Private Sub Panel34_Paint(sender As Object, e As PaintEventArgs) Handles Panel34.Paint

    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' The interval is the one of NumericUpDown4 (seconds).
        AggiornaVisulizzazioni2()
    End Sub

End Class
