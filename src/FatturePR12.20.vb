' Edits one electronic invoice on a form: header fields, body grids filled one row per add button,
' and two previews (plain text and XML) rebuilt from the fields and grids. Each body row carries
' the invoice ID from TextBox41 in column 1, so the grids can hold the rows of that invoice and
' the line-number choices list only its lines. The database routines share objConnection: each one
' opens it when closed and closes it when done. The withholding-reason lookup uses
' objConnectionFTPA instead. Date pickers write their date as yyyy-MM-dd text into a box, which
' the add buttons then copy into grid rows. PreparaNuovo must run before a document is loaded,
' since loading only appends rows.
Imports System.Data.OleDb

Partial Public Class FatturePR12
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
        ' Dots become commas and the text is then parsed in the current culture, so both "26.4"
        ' and "26,4" reach TryParse as "26,4"; the result therefore depends on the comma being
        ' that culture's decimal separator. Empty or non-numeric text returns "0.00", the same
        ' value the reset routines write and Importo_Enter clears.
        If Not Double.TryParse(Numero.Replace(".", ","), Valore) Then Return "0.00"
        ' The invariant culture always writes a dot, whatever the machine's settings, and "0.00"
        ' rounds to two places, e.g. 3 gives "3.00".
        Return Valore.ToString("0.00", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Lists the saved documents (DocFtPAPR12): column 0 the ID, 1 the number, 2 the year, as
    ''' LOADDOCUMENTO and Button30_Click read them.
    ''' </summary>
    Private Sub RiempiGrigliaDocumenti()
        ' Cleared first, so each call lists the table once instead of appending to the rows of the
        ' previous call.
        DataGridView20.Rows.Clear()
        Try
            ' The connection is opened only when found closed, but the close after the Try runs
            ' whatever state it was found in, so a caller that had it open finds it closed on
            ' return.
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            ' Sorting by year and then number lists the documents of each year in order, one year
            ' after the other.
            Dim cmd As New OleDbCommand("SELECT ID, Numero, Anno FROM DocFtPAPR12 ORDER BY Anno, Numero", objConnection)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            While dr.Read()
                DataGridView20.Rows.Add(dr(0), dr(1), dr(2))
            End While
            ' The reader is closed before the connection, which is closed after the Try.
            dr.Close()
        Catch ex As Exception
            ' A failure is only appended to Error.log in the program folder with time and form
            ' name; rows added before the failure stay in the grid.
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Now.ToString & " - in Form " & Me.Name & " - Descrizione Tecnica: " & ex.Message & vbCrLf)
        End Try
        ' Kept outside the Try, so it also runs after an error.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Proposes the document number (TextBox75): the highest number of the invoices of the year of
    ''' the document date (TextBox74) in the series chosen in ComboBox66, plus one.
    ''' </summary>
    Private Sub NumeroFattura()
        ' The current year is the fallback when the document date is empty or does not start with
        ' four digits.
        Dim Anno As Integer = Now.Year
        ' TextBox74 holds the yyyy-MM-dd text written by DateTimePicker1_ValueChanged, so its
        ' first four characters are the year.
        If TextBox74.Text.Length >= 4 AndAlso IsNumeric(TextBox74.Text.Substring(0, 4)) Then Anno = CInt(TextBox74.Text.Substring(0, 4))
        Try
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            ' OleDb binds the ? markers by position, so the year must be added before the series,
            ' as the next two lines do.
            Dim cmd As New OleDbCommand("SELECT max(Numero) FROM Fatture WHERE Anno=? AND Numerazione=?", objConnection)
            cmd.Parameters.AddWithValue("?", Anno)
            cmd.Parameters.AddWithValue("?", ComboBox66.Text)
            ' MAX over no matching rows gives a NULL, which arrives as DBNull, and the next test
            ' turns that case into number 1.
            Dim Ultimo As Object = cmd.ExecuteScalar()
            If IsDBNull(Ultimo) OrElse Ultimo Is Nothing Then
                ' The first invoice of a year and series is number 1.
                TextBox75.Text = 1
            Else
                ' The highest stored number plus one, e.g. 41 gives 42; the integer is converted
                ' to text on assignment.
                TextBox75.Text = CInt(Ultimo) + 1
            End If
        Catch ex As Exception
            ' After an error, TextBox75 keeps whatever number it showed before.
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Now.ToString & " - in Form " & Me.Name & " - Descrizione Tecnica: " & ex.Message & vbCrLf)
        End Try
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds both previews (plain text and XML) from the fields and the grids and shows them in
    ''' TextBox2 and TextBox172, which the save and the XML file take.
    ''' </summary>
    Private Sub AggiornaVisulizzazioni2()
        ' Both builders run before either box is set; the boxes then take the shared strings
        ' VARTextbox2 and VARTextbox172, which the save and the XML file read from the boxes.
        VisualizzazioneCiaro()
        VisualizzazioneXML()
        TextBox2.Text = VARTextbox2
        TextBox172.Text = VARTextbox172
    End Sub

    Private Sub AggiornaVisulizzazioni()
        ' Both names do the same work, so callers of either one get the same rebuild.
        AggiornaVisulizzazioni2()
    End Sub

    ''' <summary>
    ''' Empties the body before a document is loaded, so CaricaDatiDocumento, which only adds
    ''' rows, does not append to the rows of the previous document.
    ''' </summary>
    Private Sub PreparaNuovo()
        ' DataGridView20, the list of saved documents, is not in this set and keeps its rows;
        ' DataGridView4 and DataGridView17 are not cleared either.
        For Each Griglia As DataGridView In New DataGridView() {DataGridView1, DataGridView2, DataGridView3, DataGridView5, DataGridView6, DataGridView7, DataGridView8, DataGridView9, DataGridView10, DataGridView11, DataGridView12, DataGridView13, DataGridView14, DataGridView15, DataGridView16, DataGridView18, DataGridView19, DataGridView21, DataGridView22}
            Griglia.Rows.Clear()
        Next
        ' Emptying TextBox41 fires TextBox41_TextChanged, which also refills the line and DDT
        ' choices, now for no invoice.
        TextBox41.Text = ""
    End Sub

    ''' <summary>
    ''' Lists the line numbers (DataGridView2 column 3) of the invoice in TextBox41 in the boxes
    ''' that choose the line a detail refers to, as AssegnaNumeroDDT does for the DDT numbers.
    ''' </summary>
    Private Sub AssegnaNumeroDettaglioLinea()
        ' All nine boxes get the same list, so every detail panel offers the same line numbers.
        Dim Scelte() As ComboBox = {ComboBox26, ComboBox27, ComboBox28, ComboBox56, ComboBox57, ComboBox58, ComboBox59, ComboBox60, ComboBox64}
        For Each Scelta As ComboBox In Scelte
            ' Emptied first, so the lists hold only the lines of the current invoice and nothing
            ' left from an earlier one.
            Scelta.Items.Clear()
        Next
        For riga = 0 To DataGridView2.RowCount - 1
            ' Column 1 of DataGridView2 is the invoice ID that Button15-style adds write from
            ' TextBox41; only rows of the current invoice pass.
            If DataGridView2.Item(1, riga).Value = TextBox41.Text Then
                For Each Scelta As ComboBox In Scelte
                    ' Column 3 is the line number taken from TextBox167 by Button12; lines are
                    ' offered in grid order, and a number entered twice appears twice.
                    Scelta.Items.Add(DataGridView2.Item(3, riga).Value)
                Next
            End If
        Next
        For Each Scelta As ComboBox In Scelte
            ' No line is preselected, so the add buttons, which refuse an empty choice, make the
            ' user pick one.
            Scelta.Text = ""
        Next
    End Sub

    ''' <summary>
    ''' Ticks the state boxes of the selected PdAPR12 (ID in TextBox367) and iPDAPR12 (ID in
    ''' TextBox373) from their rows.
    ''' </summary>
    Private Sub aggiornaCheck()
        Try
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            ' The order of the five columns matches the order of the boxes in Stato, which is how
            ' each box gets its column.
            Dim cmd As New OleDbCommand("SELECT Zippato, Firmato, Marcato, Archiviato, Chiuso FROM PdAPR12 WHERE ID=?", objConnection)
            ' Val turns an empty or non-numeric ID into 0, so the query then looks for ID 0.
            cmd.Parameters.AddWithValue("?", Val(TextBox367.Text))
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            Dim Stato() As CheckBox = {CheckBox65, CheckBox66, CheckBox67, CheckBox68, CheckBox69}
            ' When no row matches, Trovato is False and every box is unticked instead of keeping
            ' the previous document's state.
            Dim Trovato As Boolean = dr.Read()
            For i = 0 To 4
                ' Only the exact text "SI" ticks a box; AndAlso skips reading dr(i) when there is
                ' no row.
                Stato(i).Checked = Trovato AndAlso dr(i).ToString = "SI"
            Next
            dr.Close()
            ' The first reader was closed just above, before this second command runs on the same
            ' connection.
            cmd = New OleDbCommand("SELECT Firmato, Marcato, Archiviato FROM iPDAPR12 WHERE ID=?", objConnection)
            cmd.Parameters.AddWithValue("?", Val(TextBox373.Text))
            dr = cmd.ExecuteReader()
            ' The second table has three state columns, matched in order to these three boxes.
            Stato = {CheckBox70, CheckBox71, CheckBox72}
            Trovato = dr.Read()
            For i = 0 To 2
                Stato(i).Checked = Trovato AndAlso dr(i).ToString = "SI"
            Next
            dr.Close()
        Catch ex As Exception
            ' After an error, boxes already set keep their new state and the rest keep the old
            ' one.
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Now.ToString & " - in Form " & Me.Name & " - Descrizione Tecnica: " & ex.Message & vbCrLf)
        End Try
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Marks the PdAPR12 whose ID is in TextBox367 as archived under the archive name asked for;
    ''' CancArchiviato undoes it.
    ''' </summary>
    Private Sub ArchiviaPdA()
        ' InputBox returns "" both for Cancel and for an empty answer, so both end the operation
        ' here.
        Dim NomeArchivio As String = InputBox("Inserire il nome dell'archivio.", "", "")
        If NomeArchivio = "" Then
            MsgBox("Operazione Annullata.", MsgBoxStyle.Information)
            Exit Sub
        End If
        ' No Try wraps this update, so an OleDb error reaches the caller of ArchiviaPdA.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' The name is added before the ID, matching the order of the ? markers; the ID goes in as
        ' the raw text of TextBox367, not through Val.
        Dim cmd As New OleDbCommand("UPDATE PdAPR12 SET NomeArchivio=?,Archiviato='SI' WHERE ID=?", objConnection)
        cmd.Parameters.AddWithValue("?", NomeArchivio)
        cmd.Parameters.AddWithValue("?", TextBox367.Text)
        ' Running the UPDATE changes only the row with that ID, and nothing when no row has it.
        cmd.ExecuteScalar()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    '--- Routines of the twin FatturePA12 for the same fields (line codes, discounts, other data, dates) ---

    Private Sub AggiungiCodiceArticolo()

        ' One empty row is added and then filled cell by cell at index RowCount - 1, the new row.
        DataGridView3.Rows.Add(1)
        ' Column 0 is the new row's index, e.g. the third row gets 2.
        DataGridView3(0, DataGridView3.RowCount - 1).Value = DataGridView3.RowCount - 1
        ' Column 1 ties the row to the invoice in TextBox41, as in every body grid.
        DataGridView3(1, DataGridView3.RowCount - 1).Value = TextBox41.Text
        ' ComboBox26 offers only line numbers of the current invoice, filled by
        ' AssegnaNumeroDettaglioLinea.
        DataGridView3(2, DataGridView3.RowCount - 1).Value = ComboBox26.Text
        DataGridView3(3, DataGridView3.RowCount - 1).Value = ComboBox20.Text
        DataGridView3(4, DataGridView3.RowCount - 1).Value = TextBox155.Text

        ' The tabs are switched so the grid with the new row is in view when the message appears.
        TabControl9.SelectedTab = TabPage46
        TabControl5.SelectedTab = TabPage25
        MsgBox("Dati Inseriti.", MsgBoxStyle.Information)

    End Sub

    ''' <summary>
    ''' A right click asks before removing; the row named and removed is DataGridView3.CurrentRow,
    ''' not e.RowIndex.
    ''' </summary>
    Private Sub DataGridView3_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView3.CellMouseDown
        If e.Button = MouseButtons.Right Then
            If (MsgBox("ATTENZIONE!!!" & vbNewLine & "Eliminare il Codice Articolo ID_Riga " & DataGridView3(0, DataGridView3.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo)) = MsgBoxResult.Yes Then
                DataGridView3.Rows.RemoveAt(DataGridView3.CurrentRow.Index)
            End If
        End If
    End Sub

    Private Sub CheckBox25_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox25.CheckedChanged

        ' Panel37 is usable only while CheckBox25 is ticked.
        If CheckBox25.Checked Then
            Panel37.Enabled = True
        Else
            Panel37.Enabled = False
        End If

    End Sub

    Private Sub CheckBox22_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox22.CheckedChanged
        If CheckBox22.Checked Then
            Panel38.Enabled = True
        Else
            Panel38.Enabled = False
        End If
    End Sub

    Private Sub CheckBox23_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox23.CheckedChanged
        If CheckBox23.Checked Then
            Panel36.Enabled = True
        Else
            Panel36.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Selects the list item equal to the typed text; any exception is swallowed so typing goes on.
    ''' </summary>
    Private Sub ComboBox12_TextChanged(sender As Object, e As EventArgs) Handles ComboBox12.TextChanged
        Try
            ComboBox12.SelectedItem = ComboBox12.Text
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds yyyy-MM-dd by hand: a "0" goes before a month or day under 10, e.g. month 7 and day 4
    ''' give "-07-04". NumeroFattura reads the year from the first four characters of this text.
    ''' </summary>
    Private Sub DateTimePicker1_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker1.ValueChanged
        Dim monthdestinatario As String = ""
        Dim daydestinatario As String = ""

        If DateTimePicker1.Value.Month < 10 Then
            monthdestinatario = "0"
        End If
        If DateTimePicker1.Value.Day < 10 Then
            daydestinatario = "0"
        End If
        TextBox74.Text = DateTimePicker1.Value.Year & "-" & monthdestinatario & DateTimePicker1.Value.Month & "-" & daydestinatario & DateTimePicker1.Value.Day
    End Sub

    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        ' The line (ComboBox27) is checked before the type (ComboBox21); only with both does the
        ' row get added and the panel reset.
        If Not ComboBox27.Text = "" Then
            If Not ComboBox21.Text = "" Then
                Call AggiungiScontoMaggiornazioneDettaglioLinea()
                Call ResetScontoMaggiornazioneDettaglioLinea()
            Else
                MsgBox("Indicare la Tipologia!", MsgBoxStyle.Critical)
            End If
        Else
            MsgBox("Nessuna Linea Selezionata!", MsgBoxStyle.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Columns: 0 position, 1 invoice, 2 line, 3 type, then TextBox164 and TextBox163, the two
    ''' amounts the reset sets back to "0.00".
    ''' </summary>
    Private Sub AggiungiScontoMaggiornazioneDettaglioLinea()

        DataGridView16.Rows.Add(1)
        DataGridView16(0, DataGridView16.RowCount - 1).Value = DataGridView16.RowCount - 1
        DataGridView16(1, DataGridView16.RowCount - 1).Value = TextBox41.Text
        DataGridView16(2, DataGridView16.RowCount - 1).Value = ComboBox27.Text
        DataGridView16(3, DataGridView16.RowCount - 1).Value = ComboBox21.Text
        DataGridView16(4, DataGridView16.RowCount - 1).Value = TextBox164.Text
        DataGridView16(5, DataGridView16.RowCount - 1).Value = TextBox163.Text

        TabControl9.SelectedTab = TabPage46
        TabControl5.SelectedTab = TabPage34
        MsgBox("Dati Inseriti.", MsgBoxStyle.Information)

    End Sub

    Private Sub ResetScontoMaggiornazioneDettaglioLinea()
        Try
            ' SelectedIndex takes the caret position of the text part; a position past the list
            ' throws, and the catch empties the text instead.
            ComboBox27.SelectedIndex = ComboBox27.SelectionStart
        Catch ex As Exception
            ComboBox27.Text = ""
        End Try
        ComboBox21.Text = ""
        ' "0.00" is the value Importo_Enter clears when the box is entered again.
        TextBox164.Text = "0.00"
        TextBox163.Text = "0.00"
    End Sub

    Private Sub DataGridView16_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView16.CellMouseDown
        If e.Button = MouseButtons.Right Then
            If (MsgBox("ATTENZIONE!!!" & vbNewLine & "Eliminare lo Sconto/Maggiorazione del dettaglio di linea ID_Riga " & DataGridView16(0, DataGridView16.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo)) = MsgBoxResult.Yes Then
                DataGridView16.Rows.RemoveAt(DataGridView16.CurrentRow.Index)
            End If
        End If
    End Sub

    Private Sub DataGridView16_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView16.CellContentClick

    End Sub

    Private Sub ComboBox21_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox21.KeyPress
        ' Swallowing every key means the type can come only from the list.
        e.Handled = True
    End Sub

    Private Sub ComboBox21_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox21.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' On the worker thread both builders fill the shared preview strings; the text boxes are not
    ''' set here, but only by AggiornaVisulizzazioni2.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Call VisualizzazioneCiaro()
        Call VisualizzazioneXML()
    End Sub

    Private Sub ComboBox11_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox11.SelectedIndexChanged
        ' Each of TD01 to TD06 writes its label into TextBox122; any other text leaves TextBox122
        ' unchanged.
        If ComboBox11.Text = "TD01" Then
            TextBox122.Text = "Fattura"
        End If
        If ComboBox11.Text = "TD02" Then
            TextBox122.Text = "Acc./Ant. fattura"
        End If
        If ComboBox11.Text = "TD03" Then
            TextBox122.Text = "Acc./Ant. parcella"
        End If
        If ComboBox11.Text = "TD04" Then
            TextBox122.Text = "Nota Credito"
        End If
        If ComboBox11.Text = "TD05" Then
            TextBox122.Text = "Nota Debito"
        End If
        If ComboBox11.Text = "TD06" Then
            TextBox122.Text = "Parcella"
        End If
        ' Only the first four characters, the document type code, reach the previews; text shorter
        ' than four characters makes Substring throw, and nothing here catches it.
        VARCombobox11 = ComboBox11.Text.Substring(0, 4)


    End Sub

    Private Sub ComboBox13_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox13.SelectedIndexChanged
        ' Only RT01 and RT02 have a label; another code leaves TextBox104 as it was.
        If ComboBox13.Text = "RT01" Then
            TextBox104.Text = "Rit. persone fisiche"
        End If
        If ComboBox13.Text = "RT02" Then
            TextBox104.Text = "Rit. persone giuridiche"
        End If
    End Sub

    ''' <summary>
    ''' Same zero-padded yyyy-MM-dd text as DateTimePicker1, written to TextBox21.
    ''' </summary>
    Private Sub DateTimePicker2_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker2.ValueChanged
        Dim monthdestinatario As String = ""
        Dim daydestinatario As String = ""

        If DateTimePicker2.Value.Month < 10 Then
            monthdestinatario = "0"
        End If
        If DateTimePicker2.Value.Day < 10 Then
            daydestinatario = "0"
        End If
        TextBox21.Text = DateTimePicker2.Value.Year & "-" & monthdestinatario & DateTimePicker2.Value.Month & "-" & daydestinatario & DateTimePicker2.Value.Day

    End Sub

    Private Sub Panel2_Paint(sender As Object, e As PaintEventArgs) Handles Panel2.Paint

    End Sub

    Private Sub TextBox4_TextChanged(sender As Object, e As EventArgs) Handles TextBox4.TextChanged

    End Sub

    Private Sub TabPage9_Click(sender As Object, e As EventArgs) Handles TabPage9.Click

    End Sub

    ''' <summary>
    ''' Same yyyy-MM-dd text, into TextBox159, which Button12 stores in column 8 of the line.
    ''' </summary>
    Private Sub DateTimePicker3_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker3.ValueChanged
        Dim monthdestinatario As String = ""
        Dim daydestinatario As String = ""

        If DateTimePicker3.Value.Month < 10 Then
            monthdestinatario = "0"
        End If
        If DateTimePicker3.Value.Day < 10 Then
            daydestinatario = "0"
        End If
        TextBox159.Text = DateTimePicker3.Value.Year & "-" & monthdestinatario & DateTimePicker3.Value.Month & "-" & daydestinatario & DateTimePicker3.Value.Day

    End Sub

    ''' <summary>
    ''' Same yyyy-MM-dd text, into TextBox161, which Button12 stores in column 9 of the line.
    ''' </summary>
    Private Sub DateTimePicker4_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker4.ValueChanged
        Dim monthdestinatario As String = ""
        Dim daydestinatario As String = ""

        If DateTimePicker4.Value.Month < 10 Then
            monthdestinatario = "0"
        End If
        If DateTimePicker4.Value.Day < 10 Then
            daydestinatario = "0"
        End If
        TextBox161.Text = DateTimePicker4.Value.Year & "-" & monthdestinatario & DateTimePicker4.Value.Month & "-" & daydestinatario & DateTimePicker4.Value.Day

    End Sub

    ''' <summary>
    ''' Same yyyy-MM-dd text, into TextBox171, which AggiungiAltriDatiGestionali stores in column 6
    ''' and its reset empties.
    ''' </summary>
    Private Sub DateTimePicker5_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker5.ValueChanged
        Dim monthdestinatario As String = ""
        Dim daydestinatario As String = ""

        If DateTimePicker5.Value.Month < 10 Then
            monthdestinatario = "0"
        End If
        If DateTimePicker5.Value.Day < 10 Then
            daydestinatario = "0"
        End If
        TextBox171.Text = DateTimePicker5.Value.Year & "-" & monthdestinatario & DateTimePicker5.Value.Month & "-" & daydestinatario & DateTimePicker5.Value.Day

    End Sub

    Private Sub ComboBox61_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox61.KeyPress
        ' No typing, so the regime can only be picked from the list.
        e.Handled = True
    End Sub

    Private Sub ComboBox61_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox61.SelectedIndexChanged
        Try
            ' The first four characters are the regime code; text shorter than that throws and the
            ' catch leaves TextBox22 empty.
            TextBox22.Text = ComboBox61.Text.Substring(0, 4)
        Catch ex As Exception
            TextBox22.Text = ""
        End Try


        ' The tests read TextBox22, so the description follows the code just set; a code outside
        ' RF01 to RF19 leaves TextBox116 unchanged.
        If TextBox22.Text = "RF01" Then
            TextBox116.Text = "Ordinario"
        End If
        If TextBox22.Text = "RF02" Then
            TextBox116.Text = "Contribuenti minimi"
        End If
        If TextBox22.Text = "RF03" Then
            TextBox116.Text = "Nuove iniziative produttive"
        End If
        If TextBox22.Text = "RF04" Then
            TextBox116.Text = "Agricoltura e attività connesse e pesca"
        End If
        If TextBox22.Text = "RF05" Then
            TextBox116.Text = "Vendita sali e tabacchi"
        End If
        If TextBox22.Text = "RF06" Then
            TextBox116.Text = "Commercio fiammiferi "
        End If
        If TextBox22.Text = "RF07" Then
            TextBox116.Text = "Editoria"
        End If
        If TextBox22.Text = "RF08" Then
            TextBox116.Text = "Gestione servizi telefonia pubblica"
        End If
        If TextBox22.Text = "RF09" Then
            TextBox116.Text = "Rivendita documenti di trasporto pubblico e di sosta"
        End If
        If TextBox22.Text = "RF10" Then
            TextBox116.Text = "Intrattenimenti, giochi e altre attività di cui alla tariffa allegata al DPR 640/72"
        End If
        If TextBox22.Text = "RF11" Then
            TextBox116.Text = "Agenzie viaggi e turismo"
        End If
        If TextBox22.Text = "RF12" Then
            TextBox116.Text = "Agriturismo"
        End If
        If TextBox22.Text = "RF13" Then
            TextBox116.Text = "Vendite a domicilio"
        End If
        If TextBox22.Text = "RF14" Then
            TextBox116.Text = "Rivendita beni usati, oggetti d’arte, d’antiquariato o da collezione"
        End If
        If TextBox22.Text = "RF15" Then
            TextBox116.Text = "Agenzie di vendite all’asta di oggetti d’arte, antiquariato o da collezione"
        End If
        If TextBox22.Text = "RF16" Then
            TextBox116.Text = "IVA per cassa P.A."
        End If
        If TextBox22.Text = "RF17" Then
            TextBox116.Text = "IVA per cassa"
        End If
        If TextBox22.Text = "RF18" Then
            TextBox116.Text = "Altro"
        End If
        If TextBox22.Text = "RF19" Then
            TextBox116.Text = "Regime forfettario"
        End If

    End Sub

    Private Sub ComboBox16_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox16.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox16_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox16.SelectedIndexChanged
        ' VARCombobox16 keeps only the four-character fund type code, which Button14 stores in
        ' column 2 instead of the combo text.
        VARCombobox16 = ComboBox16.Text.Substring(0, 4)
    End Sub

    Private Sub ComboBox15_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox15.SelectedIndexChanged
        ' The whole item text is kept, not a four-character code as for ComboBox16.
        VARCombobox15 = ComboBox15.Text
    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        ' Only the line choice is required here; the other fields may be empty.
        If Not ComboBox28.Text = "" Then
            Call AggiungiAltriDatiGestionali()
            Call ResetAltriDatiGestionali()
        Else
            MsgBox("Nessuna Linea Selezionata!", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub ResetAltriDatiGestionali()
        Try
            ' Same caret-position selection as ResetScontoMaggiornazioneDettaglioLinea, with the
            ' catch emptying the text when the position is past the list.
            ComboBox28.SelectedIndex = ComboBox28.SelectionStart
        Catch ex As Exception
            ComboBox28.Text = ""
        End Try
        ComboBox23.Text = ""
        TextBox170.Text = ""
        TextBox169.Text = "0.00"
        ' TextBox171 is the date written by DateTimePicker5; emptying it means the next row has no
        ' date unless one is picked again.
        TextBox171.Text = ""
    End Sub

    Private Sub AggiungiAltriDatiGestionali()

        ' Columns: 0 position, 1 invoice, 2 line, 3 ComboBox23, 4 TextBox170, 5 TextBox169, 6 the
        ' date from TextBox171.
        DataGridView18.Rows.Add(1)
        DataGridView18(0, DataGridView18.RowCount - 1).Value = DataGridView18.RowCount - 1
        DataGridView18(1, DataGridView18.RowCount - 1).Value = TextBox41.Text
        DataGridView18(2, DataGridView18.RowCount - 1).Value = ComboBox28.Text
        DataGridView18(3, DataGridView18.RowCount - 1).Value = ComboBox23.Text
        DataGridView18(4, DataGridView18.RowCount - 1).Value = TextBox170.Text
        DataGridView18(5, DataGridView18.RowCount - 1).Value = TextBox169.Text
        DataGridView18(6, DataGridView18.RowCount - 1).Value = TextBox171.Text

        TabControl9.SelectedTab = TabPage46
        TabControl5.SelectedTab = TabPage35
        MsgBox("Dati Inseriti.", MsgBoxStyle.Information)


    End Sub

    Private Sub DataGridView18_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView18.CellMouseDown
        If e.Button = MouseButtons.Right Then
            ' As in the other grids, the row removed is DataGridView18.CurrentRow, confirmed by
            ' its column 0 value.
            If (MsgBox("ATTENZIONE!!!" & vbNewLine & "Eliminare Altri Dati Gentionali ID_Riga " & DataGridView18(0, DataGridView18.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo)) = MsgBoxResult.Yes Then
                DataGridView18.Rows.RemoveAt(DataGridView18.CurrentRow.Index)
            End If
        End If
    End Sub

    Private Sub ComboBox23_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox23.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Same yyyy-MM-dd text, into TextBox95, which Button2 stores in column 4 of DataGridView7.
    ''' </summary>
    Private Sub DateTimePicker6_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker6.ValueChanged
        Dim monthdestinatario As String = ""
        Dim daydestinatario As String = ""

        If DateTimePicker6.Value.Month < 10 Then
            monthdestinatario = "0"
        End If
        If DateTimePicker6.Value.Day < 10 Then
            daydestinatario = "0"
        End If
        TextBox95.Text = DateTimePicker6.Value.Year & "-" & monthdestinatario & DateTimePicker6.Value.Month & "-" & daydestinatario & DateTimePicker6.Value.Day

    End Sub

    ''' <summary>
    ''' Same zero-padded yyyy-MM-dd text, written to TextBox102.
    ''' </summary>
    Private Sub DateTimePicker7_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker7.ValueChanged
        Dim monthdestinatario As String = ""
        Dim daydestinatario As String = ""

        If DateTimePicker7.Value.Month < 10 Then
            monthdestinatario = "0"
        End If
        If DateTimePicker7.Value.Day < 10 Then
            daydestinatario = "0"
        End If
        TextBox102.Text = DateTimePicker7.Value.Year & "-" & monthdestinatario & DateTimePicker7.Value.Month & "-" & daydestinatario & DateTimePicker7.Value.Day

    End Sub

    ''' <summary>
    ''' Same zero-padded yyyy-MM-dd text, written to TextBox108.
    ''' </summary>
    Private Sub DateTimePicker8_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker8.ValueChanged
        Dim monthdestinatario As String = ""
        Dim daydestinatario As String = ""

        If DateTimePicker8.Value.Month < 10 Then
            monthdestinatario = "0"
        End If
        If DateTimePicker8.Value.Day < 10 Then
            daydestinatario = "0"
        End If
        TextBox108.Text = DateTimePicker8.Value.Year & "-" & monthdestinatario & DateTimePicker8.Value.Month & "-" & daydestinatario & DateTimePicker8.Value.Day

    End Sub

    ''' <summary>
    ''' Same zero-padded yyyy-MM-dd text, written to TextBox114.
    ''' </summary>
    Private Sub DateTimePicker9_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker9.ValueChanged
        Dim monthdestinatario As String = ""
        Dim daydestinatario As String = ""

        If DateTimePicker9.Value.Month < 10 Then
            monthdestinatario = "0"
        End If
        If DateTimePicker9.Value.Day < 10 Then
            daydestinatario = "0"
        End If
        TextBox114.Text = DateTimePicker9.Value.Year & "-" & monthdestinatario & DateTimePicker9.Value.Month & "-" & daydestinatario & DateTimePicker9.Value.Day

    End Sub

    ''' <summary>
    ''' Same zero-padded yyyy-MM-dd text, written to TextBox120.
    ''' </summary>
    Private Sub DateTimePicker10_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker10.ValueChanged
        Dim monthdestinatario As String = ""
        Dim daydestinatario As String = ""

        If DateTimePicker10.Value.Month < 10 Then
            monthdestinatario = "0"
        End If
        If DateTimePicker10.Value.Day < 10 Then
            daydestinatario = "0"
        End If
        TextBox120.Text = DateTimePicker10.Value.Year & "-" & monthdestinatario & DateTimePicker10.Value.Month & "-" & daydestinatario & DateTimePicker10.Value.Day

    End Sub

    ''' <summary>
    ''' Same zero-padded yyyy-MM-dd text, written to TextBox187.
    ''' </summary>
    Private Sub DateTimePicker11_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker11.ValueChanged
        Dim monthdestinatario As String = ""
        Dim daydestinatario As String = ""

        If DateTimePicker11.Value.Month < 10 Then
            monthdestinatario = "0"
        End If
        If DateTimePicker11.Value.Day < 10 Then
            daydestinatario = "0"
        End If
        TextBox187.Text = DateTimePicker11.Value.Year & "-" & monthdestinatario & DateTimePicker11.Value.Month & "-" & daydestinatario & DateTimePicker11.Value.Day

    End Sub

    Private Sub DataGridView7_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView7.CellContentClick

    End Sub

    Private Sub DataGridView7_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView7.CellMouseDown
        If e.Button = MouseButtons.Right Then
            ' Removes DataGridView7.CurrentRow after the Yes answer; No leaves the grid unchanged.
            If (MsgBox("ATTENZIONE!!!" & vbNewLine & "Eliminare Dati Ordine Acquisto ID_Riga " & DataGridView7(0, DataGridView7.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo)) = MsgBoxResult.Yes Then
                DataGridView7.Rows.RemoveAt(DataGridView7.CurrentRow.Index)
            End If
        End If
    End Sub

    Private Sub DataGridView8_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView8.CellMouseDown
        If e.Button = MouseButtons.Right Then
            If (MsgBox("ATTENZIONE!!!" & vbNewLine & "Eliminare Dati Contratto ID_Riga " & DataGridView8(0, DataGridView8.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo)) = MsgBoxResult.Yes Then
                DataGridView8.Rows.RemoveAt(DataGridView8.CurrentRow.Index)
            End If
        End If
    End Sub

    Private Sub DataGridView9_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView9.CellMouseDown
        If e.Button = MouseButtons.Right Then
            If (MsgBox("ATTENZIONE!!!" & vbNewLine & "Eliminare Dati Convenzione ID_Riga " & DataGridView9(0, DataGridView9.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo)) = MsgBoxResult.Yes Then
                DataGridView9.Rows.RemoveAt(DataGridView9.CurrentRow.Index)
            End If
        End If
    End Sub

    '--- Body of the invoice: each add button puts one row of its panel's fields into its grid, in
    '--- the column order CaricaDatiDocumento loads (column 0 the row's position, column 1 TextBox41).

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        'Aggiunta Dati Generali
        If TextBox41.Text <> "" And ComboBox11.Text <> "" And TextBox74.Text <> "" And TextBox75.Text <> "" Then
            ' Sixteen values fill columns 0 to 15; column 0 is the row count before adding, which
            ' equals the row's index only while no row has been removed.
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
            ' VARCombobox16 is the code set when ComboBox16 last changed selection, so the row
            ' takes the selected type even if the box text differs.
            DataGridView5.Rows.Add(DataGridView5.RowCount, TextBox41.Text, VARCombobox16, TextBox83.Text, TextBox82.Text, TextBox81.Text, TextBox84.Text, ComboBox15.Text, TextBox85.Text, TextBox86.Text)
            MsgBox("Dati Inseriti.", MsgBoxStyle.Information)
        Else
            MsgBox("Indicare il Tipo Cassa!", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        'Aggiunta Sconto/Maggiorazione del documento
        If ComboBox18.Text <> "" Then
            ' Five columns: position, invoice, type, then TextBox88 and TextBox89.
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
            ' Twenty-four values fill columns 0 to 23; with invoice "7" and two rows already
            ' present, column 2 becomes "7-2". Column 3, TextBox167, is the line number the detail
            ' panels list.
            DataGridView2.Rows.Add(DataGridView2.RowCount, TextBox41.Text, TextBox41.Text & "-" & DataGridView2.RowCount, TextBox167.Text, ComboBox19.Text, TextBox156.Text, TextBox157.Text, TextBox158.Text, TextBox159.Text, TextBox161.Text, TextBox162.Text, TextBox165.Text, TextBox166.Text, ComboBox22.Text, TextBox168.Text, TextBox160.Text, TextBox183.Text, TextBox178.Text, TextBox182.Text, TextBox181.Text, TextBox180.Text, TextBox177.Text, ComboBox29.Text, TextBox179.Text)
            ' The tab with the detail panels is shown so the line just added can be detailed at
            ' once.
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
            ' ComboBox26 holds the chosen line number, which AggiungiCodiceArticolo writes into
            ' column 2.
            AggiungiCodiceArticolo()
        Else
            MsgBox("Nessuna Linea Selezionata!", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        'Aggiunta Dati Ordine Acquisto
        If ComboBox56.Text <> "" Then
            ' Eight columns: position, invoice, line from ComboBox56, then the order fields, with
            ' the date of DateTimePicker6 in column 4.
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
            ' Keeps the first four characters; shorter text throws and the catch empties
            ' TextBox125.
            TextBox125.Text = ComboBox31.Text.Substring(0, 4)
        Catch ex As Exception
            TextBox125.Text = ""
        End Try
    End Sub

    Private Sub ComboBox14_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox14.SelectedIndexChanged
        ' The lookup runs on each change of selection; an unknown code shows an empty description.
        TextBox78.Text = RicavaDescrizioneCausale(ComboBox14.Text)
    End Sub

    ''' <summary>
    ''' The description of a payment reason of a withholding (Modello770S), "" for an unknown code.
    ''' </summary>
    Public Function RicavaDescrizioneCausale(ByVal codice As String) As String
        ' Stays "" when no row has the code.
        Dim Descrizione As String = ""
        ' The lookup tables live on objConnectionFTPA, opened and closed on each call.
        If objConnectionFTPA.State = ConnectionState.Closed Then objConnectionFTPA.Open()
        Dim cmd As New OleDbCommand("SELECT DESCRIZIONE FROM Modello770S WHERE CODICE=?", objConnectionFTPA)
        ' OleDb ignores the parameter name and binds by position, so "@CODICE" fills the only ?
        ' marker.
        cmd.Parameters.AddWithValue("@CODICE", codice)
        Dim dr As OleDbDataReader = cmd.ExecuteReader()
        ' Only the first matching row is read.
        If dr.Read() Then Descrizione = dr(0).ToString
        dr.Close()
        If objConnectionFTPA.State = ConnectionState.Open Then objConnectionFTPA.Close()
        Return Descrizione
    End Function

    '--- Countries of the header parties: the code goes to the previews, its name beside the box ---

    Private Sub ComboBox6_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox6.SelectedIndexChanged
        ' The code itself goes to the previews through VARCombobox6; RicavaPaese fills the name
        ' box beside it.
        VARCombobox6 = ComboBox6.Text
        TextBox42.Text = RicavaPaese(ComboBox6.Text)
    End Sub

    Private Sub ComboBox7_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox7.SelectedIndexChanged
        VARCombobox7 = ComboBox7.Text
        TextBox58.Text = RicavaPaese(ComboBox7.Text)
    End Sub

    Private Sub ComboBox8_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox8.SelectedIndexChanged
        ' The code is kept for the previews, but no name is looked up for this box.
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
        ' As for the other parties, the code goes to VARCombobox34 and its name to TextBox223.
        VARCombobox34 = ComboBox34.Text
        TextBox223.Text = RicavaPaese(ComboBox34.Text)
    End Sub

    Private Sub ComboBox10_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox10.SelectedIndexChanged
        ' Kept for the previews without a name lookup or a key filter of its own beyond the
        ' list-only rule.
        VARCombobox10 = ComboBox10.Text
    End Sub

    Private Sub ComboBoxPaese_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox6.KeyPress, ComboBox7.KeyPress, ComboBox8.KeyPress, ComboBox9.KeyPress, ComboBox17.KeyPress
        ' Each key typed into these boxes is replaced by the character whose code Maius returns
        ' for the typed character's code.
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
        ' Each radio pair opens one set of boxes and closes the other; the If makes only the newly
        ' checked button act, since the handler of the one being unchecked also runs.
        If RadioButton5.Checked Then
            TextBox54.Enabled = True
            TextBox53.Enabled = False
            TextBox52.Enabled = False
        End If
    End Sub

    Private Sub RadioButton6_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton6.CheckedChanged
        ' The opposite of RadioButton5: TextBox54 closes, TextBox53 and TextBox52 open.
        If RadioButton6.Checked Then
            TextBox54.Enabled = False
            TextBox53.Enabled = True
            TextBox52.Enabled = True
        End If
    End Sub

    Private Sub RadioButton7_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton7.CheckedChanged
        ' Same pattern for the second party: TextBox68 against TextBox67 and TextBox66.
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
        ' Same pattern: TextBox131 against TextBox130 and TextBox128.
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
        ' Same pattern: TextBox220 against TextBox219 and TextBox218.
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
        ' The panel simply mirrors the tick, the same effect as the If/Else used for CheckBox25.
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
        Panel31.Enabled = CheckBox20.Checked
    End Sub

    '--- Amounts: the "0.00" a reset leaves is cleared on entry, two decimals on leaving ---

    Private Sub Importo_Enter(sender As Object, e As EventArgs) Handles TextBox76.Enter, TextBox77.Enter, TextBox79.Enter, TextBox81.Enter, TextBox82.Enter, TextBox83.Enter, TextBox84.Enter, TextBox87.Enter, TextBox88.Enter, TextBox89.Enter, TextBox90.Enter, TextBox157.Enter, TextBox162.Enter, TextBox163.Enter, TextBox164.Enter, TextBox166.Enter, TextBox169.Enter, TextBox177.Enter, TextBox180.Enter, TextBox190.Enter, TextBox200.Enter, TextBox202.Enter
        ' sender is an Object, so .Text is resolved at run time; only the exact "0.00" is cleared,
        ' any other value stays for editing.
        If sender.Text = "0.00" Then sender.Text = ""
    End Sub

    Private Sub Importo_Leave(sender As Object, e As EventArgs) Handles TextBox76.Leave, TextBox77.Leave, TextBox79.Leave, TextBox81.Leave, TextBox82.Leave, TextBox83.Leave, TextBox84.Leave, TextBox87.Leave, TextBox88.Leave, TextBox89.Leave, TextBox90.MouseLeave, TextBox157.Leave, TextBox162.Leave, TextBox163.Leave, TextBox164.Leave, TextBox165.Leave, TextBox166.Leave, TextBox169.Leave, TextBox177.Leave, TextBox180.Leave, TextBox181.Leave
        ' Reformats on leaving, e.g. "12,5" becomes "12.50" and "abc" becomes "0.00". TextBox90 is
        ' handled on MouseLeave, so moving the pointer off it reformats it; TextBox165 and
        ' TextBox181 are reformatted but not cleared on entry.
        sender.Text = NumeroConDecimali(sender.Text)
    End Sub

    ''' <summary>
    ''' The fields of the body reach the previews through their grids, when added: a change of the
    ''' text alone changes nothing (VisualizzazioneXML would only warn again at each key while the
    ''' tax regime is empty). TextBox168 is written by ComboBox63 only.
    ''' </summary>
    Private Sub CampoCorpo_Changed(sender As Object, e As EventArgs) Handles TextBox76.TextChanged, TextBox77.TextChanged, TextBox81.TextChanged, TextBox82.TextChanged, TextBox83.TextChanged, TextBox84.TextChanged, TextBox79.TextChanged, TextBox87.TextChanged, TextBox88.TextChanged, TextBox89.TextChanged, TextBox90.TextChanged, TextBox157.TextChanged, TextBox162.TextChanged, TextBox163.TextChanged, TextBox164.TextChanged, TextBox165.TextChanged, TextBox166.TextChanged, TextBox168.TextChanged, TextBox169.TextChanged, TextBox177.TextChanged, TextBox178.TextChanged, TextBox179.TextChanged, TextBox180.TextChanged, TextBox181.TextChanged, TextBox168.Leave

    End Sub

    '--- Dates and codes of the header ---

    Private Sub TextBox4_Enter(sender As Object, e As EventArgs) Handles TextBox4.Enter
        ' "NNNN-AAAA" is a placeholder: removed on entry, and put back by TextBox4_Leave when the
        ' box is left empty.
        If TextBox4.Text = "NNNN-AAAA" Then TextBox4.Text = ""
    End Sub

    Private Sub TextBox4_Leave(sender As Object, e As EventArgs) Handles TextBox4.Leave
        If TextBox4.Text = "" Then TextBox4.Text = "NNNN-AAAA"
    End Sub

    Private Sub TextBox6_Enter(sender As Object, e As EventArgs) Handles TextBox6.Enter

    End Sub

    Private Sub TextBox6_Leave(sender As Object, e As EventArgs) Handles TextBox6.Leave
        ' Whatever is typed is stored upper-case once the box loses focus.
        TextBox6.Text = TextBox6.Text.ToUpper
    End Sub

    Private Sub TextBox41_TextChanged(sender As Object, e As EventArgs) Handles TextBox41.TextChanged
        ' The line and DDT numbers offered by the detail panels are those of this invoice.
        AssegnaNumeroDettaglioLinea()
        ' Runs after the line choices are refilled, so both sets of detail boxes follow the same
        ' invoice ID.
        AssegnaNumeroDDT()
    End Sub

    Private Sub DataGridView4_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView4.CellClick, DataGridView4.CellContentClick

    End Sub

    Private Sub Panel34_Paint(sender As Object, e As PaintEventArgs) Handles Panel34.Paint

    End Sub

    ''' <summary>
    ''' Each tick rebuilds both previews whole from the fields and grids, so they follow the body
    ''' without a button press.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' The interval is the one of NumericUpDown4 (seconds).
        AggiornaVisulizzazioni2()
    End Sub

End Class
