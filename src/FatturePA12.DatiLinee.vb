' Windows Forms event handlers for one partial form class that collect invoice detail data into
' grids and keep descriptive fields in step with the user's choices. Each "add" routine copies the
' current input controls into a new row of DataGridView3, 16 or 18, switches tabs and confirms
' with a message; the paired reset routines then clear the inputs for the next entry.
' Right-clicking a row in any of six grids asks for confirmation and removes it. Date pickers
' write their value into text boxes as year-month-day text, code combos fill description boxes or
' the VARCombobox fields, and three check boxes enable or disable whole panels.
Imports MySql.Data.MySqlClient
Imports System.Math
Imports System.Net.Mail
Imports System.Web

Partial Public Class FatturePA12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends one row to DataGridView3 and writes to the row at index RowCount - 1, storing that
    ''' index in column 0 as its ID_Riga; with two rows already present, the new row gets 2. Rows
    ''' are not renumbered on deletion, so a later add can take an ID that another row already has.
    ''' </summary>
    Private Sub AggiungiCodiceArticolo()

        DataGridView3.Rows.Add(1)
        DataGridView3(0, DataGridView3.RowCount - 1).Value = DataGridView3.RowCount - 1
        ' Column 1 receives TextBox41, the same value that the Sconto/Maggiorazione and Altri Dati
        ' Gestionali routines copy into column 1 of their grids, so rows added at the same moment
        ' in all three grids carry the same key.
        DataGridView3(1, DataGridView3.RowCount - 1).Value = TextBox41.Text
        DataGridView3(2, DataGridView3.RowCount - 1).Value = ComboBox26.Text
        DataGridView3(3, DataGridView3.RowCount - 1).Value = ComboBox20.Text
        DataGridView3(4, DataGridView3.RowCount - 1).Value = TextBox155.Text

        ' Brings the tab pages holding the results into view before the confirmation box appears.
        TabControl9.SelectedTab = TabPage46
        TabControl5.SelectedTab = TabPage25
        MsgBox("Dati Inseriti.", MsgBoxStyle.Information)

    End Sub

    ''' <summary>
    ''' Right button only. The row removed is CurrentRow, which is not necessarily the row under the
    ''' pointer (e.RowIndex), and the prompt shows that row's column 0 value. The CurrentRow check
    ''' avoids a null reference when the grid has no current row.
    ''' </summary>
    Private Sub DataGridView3_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView3.CellMouseDown
        If e.Button = MouseButtons.Right AndAlso DataGridView3.CurrentRow IsNot Nothing Then
            If (MsgBox("ATTENZIONE!!!" & vbNewLine & "Eliminare il Codice Articolo ID_Riga " & DataGridView3(0, DataGridView3.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo)) = MsgBoxResult.Yes Then
                DataGridView3.Rows.RemoveAt(DataGridView3.CurrentRow.Index)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Disabling Panel37 also disables every control inside it, so its inputs cannot be edited
    ''' while CheckBox25 is unchecked. The two handlers that follow work the same way for Panel38
    ''' and Panel36.
    ''' </summary>
    Private Sub CheckBox25_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox25.CheckedChanged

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
    ''' Tries to select the list item whose value equals the typed text. Any exception from the
    ''' assignment is caught and discarded, so typing text that matches no item never interrupts
    ''' input.
    ''' </summary>
    Private Sub ComboBox12_TextChanged(sender As Object, e As EventArgs) Handles ComboBox12.TextChanged
        Try
            ComboBox12.SelectedItem = ComboBox12.Text
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Formats the picker value as year-month-day, zero-padding month and day by hand: month 3 and
    ''' day 14 give "-03-14", and month 11 and day 5 give "-11-05". Every DateTimePicker handler
    ''' below repeats this pattern and writes to its own text box.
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

    ''' <summary>
    ''' Requires both combos to be filled: an empty ComboBox27 gives the "no line selected" warning
    ''' and an empty ComboBox21 gives the "type required" error, and in either case nothing is
    ''' added.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        If Not ComboBox27.Text = "" Then
            If Not ComboBox21.Text = "" Then
                Call AggiungiScontoMaggiornazioneDettaglioLinea()
                ' The reset must run after the add, because the add reads ComboBox27, ComboBox21,
                ' TextBox164 and TextBox163, which the reset then overwrites.
                Call ResetScontoMaggiornazioneDettaglioLinea()
            Else
                MsgBox("Indicare la Tipologia!", MsgBoxStyle.Critical)
            End If
        Else
            MsgBox("Nessuna Linea Selezionata!", MsgBoxStyle.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Same row-append pattern as AggiungiCodiceArticolo, with six columns: ID, the TextBox41 key,
    ''' ComboBox27, ComboBox21, and the two values from TextBox164 and TextBox163, all stored as
    ''' text.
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

    ''' <summary>
    ''' Assigns ComboBox27's caret position (SelectionStart) as its selected index. If that number
    ''' is not a valid index, the setter throws and the catch clears the text instead. The two
    ''' amount boxes return to "0.00" rather than being emptied.
    ''' </summary>
    Private Sub ResetScontoMaggiornazioneDettaglioLinea()
        Try
            ComboBox27.SelectedIndex = ComboBox27.SelectionStart
        Catch ex As Exception
            ComboBox27.Text = ""
        End Try
        ComboBox21.Text = ""
        TextBox164.Text = "0.00"
        TextBox163.Text = "0.00"
    End Sub

    ''' <summary>
    ''' Same right-click confirm-and-delete pattern as DataGridView3, removing CurrentRow from
    ''' DataGridView16.
    ''' </summary>
    Private Sub DataGridView16_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView16.CellMouseDown
        If e.Button = MouseButtons.Right AndAlso DataGridView16.CurrentRow IsNot Nothing Then
            If (MsgBox("ATTENZIONE!!!" & vbNewLine & "Eliminare lo Sconto/Maggiorazione del dettaglio di linea ID_Riga " & DataGridView16(0, DataGridView16.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo)) = MsgBoxResult.Yes Then
                DataGridView16.Rows.RemoveAt(DataGridView16.CurrentRow.Index)
            End If
        End If
    End Sub

    Private Sub DataGridView16_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView16.CellContentClick

    End Sub

    ''' <summary>
    ''' Marking every key press as handled blocks typed characters, so ComboBox21 can only be set
    ''' from its list or from code, such as the reset that empties its text.
    ''' </summary>
    Private Sub ComboBox21_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox21.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox21_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox21.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' DoWork runs on a thread-pool thread rather than the UI thread. It calls VisualizzazioneCiaro
    ''' and then VisualizzazioneXML, in that order, with no result or cancellation handling here.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Call VisualizzazioneCiaro()
        Call VisualizzazioneXML()
    End Sub

    ''' <summary>
    ''' Maps TD01 through TD06 to a description in TextBox122. Any other code leaves TextBox122
    ''' unchanged, so an earlier description can remain.
    ''' </summary>
    Private Sub ComboBox11_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox11.SelectedIndexChanged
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
        ' Stores the first four characters in VARCombobox11 on every selection, including codes
        ' that have no description. Substring(0, 4) assumes the text is at least four characters
        ' long; there is no Try here, unlike the ComboBox61 handler.
        VARCombobox11 = ComboBox11.Text.Substring(0, 4)


    End Sub

    ''' <summary>
    ''' Only RT01 and RT02 are mapped; any other text leaves TextBox104 unchanged.
    ''' </summary>
    Private Sub ComboBox13_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox13.SelectedIndexChanged
        If ComboBox13.Text = "RT01" Then
            TextBox104.Text = "Rit. persone fisiche"
        End If
        If ComboBox13.Text = "RT02" Then
            TextBox104.Text = "Rit. persone giuridiche"
        End If
    End Sub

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

    ''' <summary>
    ''' Suppresses typed input, so ComboBox61's value comes only from its list.
    ''' </summary>
    Private Sub ComboBox61_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox61.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Takes the first four characters as the RF code. If the text is shorter than four characters,
    ''' the Substring call throws, TextBox22 is emptied, none of the comparisons below match, and
    ''' TextBox116 keeps its previous description.
    ''' </summary>
    Private Sub ComboBox61_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox61.SelectedIndexChanged
        Try
            TextBox22.Text = ComboBox61.Text.Substring(0, 4)
        Catch ex As Exception
            TextBox22.Text = ""
        End Try


        ' Each comparison is independent and tests the exact four-character code. RF01 through
        ' RF19 each set one description, and only the last match would win if more than one could
        ' apply.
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

    ''' <summary>
    ''' Typed characters are discarded, so ComboBox16 changes only through list selection.
    ''' </summary>
    Private Sub ComboBox16_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox16.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox16_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox16.SelectedIndexChanged
        ' VARCombobox16 receives only the four-character code prefix, whereas the ComboBox15
        ' handler below stores the full text in VARCombobox15.
        VARCombobox16 = ComboBox16.Text.Substring(0, 4)
    End Sub

    Private Sub ComboBox15_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox15.SelectedIndexChanged
        VARCombobox15 = ComboBox15.Text
    End Sub

    ''' <summary>
    ''' Only ComboBox28 is required here. The other inputs may be empty and are copied as they are.
    ''' </summary>
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        If Not ComboBox28.Text = "" Then
            Call AggiungiAltriDatiGestionali()
            Call ResetAltriDatiGestionali()
        Else
            MsgBox("Nessuna Linea Selezionata!", MsgBoxStyle.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Mirrors ResetScontoMaggiornazioneDettaglioLinea: the SelectionStart index assignment falls
    ''' back to clearing the text. TextBox169 returns to "0.00", and TextBox171, the box that
    ''' DateTimePicker5 fills, is emptied.
    ''' </summary>
    Private Sub ResetAltriDatiGestionali()
        Try
            ComboBox28.SelectedIndex = ComboBox28.SelectionStart
        Catch ex As Exception
            ComboBox28.Text = ""
        End Try
        ComboBox23.Text = ""
        TextBox170.Text = ""
        TextBox169.Text = "0.00"
        TextBox171.Text = ""
    End Sub

    ''' <summary>
    ''' Appends to DataGridView18 with seven columns: ID, the TextBox41 key, ComboBox28, ComboBox23,
    ''' the TextBox170 text, the TextBox169 amount and the TextBox171 date text.
    ''' </summary>
    Private Sub AggiungiAltriDatiGestionali()

        DataGridView18.Rows.Add(1)
        DataGridView18(0, DataGridView18.RowCount - 1).Value = DataGridView18.RowCount - 1
        DataGridView18(1, DataGridView18.RowCount - 1).Value = TextBox41.Text
        DataGridView18(2, DataGridView18.RowCount - 1).Value = ComboBox28.Text
        DataGridView18(3, DataGridView18.RowCount - 1).Value = ComboBox23.Text
        DataGridView18(4, DataGridView18.RowCount - 1).Value = TextBox170.Text
        DataGridView18(5, DataGridView18.RowCount - 1).Value = TextBox169.Text
        DataGridView18(6, DataGridView18.RowCount - 1).Value = TextBox171.Text

        ' Shows TabPage35 inside TabPage46, where the row was just added, before the confirmation
        ' message.
        TabControl9.SelectedTab = TabPage46
        TabControl5.SelectedTab = TabPage35
        MsgBox("Dati Inseriti.", MsgBoxStyle.Information)


    End Sub


    ''' <summary>
    ''' Right-click deletion for DataGridView18, following the same CurrentRow-based pattern as the
    ''' other grids.
    ''' </summary>
    Private Sub DataGridView18_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView18.CellMouseDown
        If e.Button = MouseButtons.Right AndAlso DataGridView18.CurrentRow IsNot Nothing Then
            If (MsgBox("ATTENZIONE!!!" & vbNewLine & "Eliminare Altri Dati Gentionali ID_Riga " & DataGridView18(0, DataGridView18.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo)) = MsgBoxResult.Yes Then
                DataGridView18.Rows.RemoveAt(DataGridView18.CurrentRow.Index)
            End If
        End If
    End Sub

    Private Sub ComboBox23_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox23.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Same zero-padded year-month-day formatting, written to TextBox95. The pickers that follow
    ''' write to TextBox102, 108, 114, 120 and 187.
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

    ''' <summary>
    ''' Right-click removal for DataGridView7 after a Yes answer. This grid is not filled by any
    ''' routine in this class file.
    ''' </summary>
    Private Sub DataGridView7_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView7.CellMouseDown
        If e.Button = MouseButtons.Right AndAlso DataGridView7.CurrentRow IsNot Nothing Then
            If (MsgBox("ATTENZIONE!!!" & vbNewLine & "Eliminare Dati Ordine Acquisto ID_Riga " & DataGridView7(0, DataGridView7.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo)) = MsgBoxResult.Yes Then
                DataGridView7.Rows.RemoveAt(DataGridView7.CurrentRow.Index)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same confirm-and-remove behaviour for DataGridView8, acting on CurrentRow rather than the
    ''' clicked cell.
    ''' </summary>
    Private Sub DataGridView8_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView8.CellMouseDown
        If e.Button = MouseButtons.Right AndAlso DataGridView8.CurrentRow IsNot Nothing Then
            If (MsgBox("ATTENZIONE!!!" & vbNewLine & "Eliminare Dati Contratto ID_Riga " & DataGridView8(0, DataGridView8.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo)) = MsgBoxResult.Yes Then
                DataGridView8.Rows.RemoveAt(DataGridView8.CurrentRow.Index)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Same confirm-and-remove behaviour for DataGridView9. Answering No leaves the grid untouched.
    ''' </summary>
    Private Sub DataGridView9_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView9.CellMouseDown
        If e.Button = MouseButtons.Right AndAlso DataGridView9.CurrentRow IsNot Nothing Then
            If (MsgBox("ATTENZIONE!!!" & vbNewLine & "Eliminare Dati Convenzione ID_Riga " & DataGridView9(0, DataGridView9.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo)) = MsgBoxResult.Yes Then
                DataGridView9.Rows.RemoveAt(DataGridView9.CurrentRow.Index)
            End If
        End If
    End Sub

End Class
