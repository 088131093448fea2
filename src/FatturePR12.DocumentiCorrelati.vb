' Collects the related-document blocks of an electronic invoice in grids on the form: contract,
' convention, receipt and linked-invoice data, SAL phases, vehicle data, DDTs and carrier data.
' Each add button checks a required field. An Aggiungi routine then appends a grid row keyed by
' the invoice identifier in TextBox41 and switches tabs to show it, and a Reset routine restores
' the inputs and their placeholders. The add must run before the reset, because it reads the
' fields the reset clears. A right click on a grid asks for confirmation and deletes the current
' row. DDT numbers follow the highest number in the DDT grid, and AssegnaNumeroDDT refills
' ComboBox25 with the current invoice's DDTs, one of which carrier data needs before it can be
' added.
Imports System.Net.Mime.MediaTypeNames
Imports IMAPI2
Imports IMAPI2FS
Imports System.Net.Mail
Imports MySql.Data.MySqlClient
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Web
Partial Public Class FatturePR12
    Inherits System.Windows.Forms.Form

    '<-Sezione Fattura Elettronica->
    '<-Gestione DatiTerzi->
    Private Sub DataGridView10_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView10.CellMouseDown
        ' Only the right button starts a deletion, and only when a current row exists. The row
        ' removed is CurrentRow, not the row at e.RowIndex, so the row under the pointer is not
        ' necessarily the one deleted.
        If e.Button = MouseButtons.Right AndAlso DataGridView10.CurrentRow IsNot Nothing Then
            ' The ID shown in the prompt is column 0, the row ID written when the row was added.
            If MsgBox("ATTENZIONE!!!" & vbCrLf & "Eliminare Dati Ricezione ID_Riga " & DataGridView10.Item(0, DataGridView10.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                DataGridView10.Rows.RemoveAt(DataGridView10.CurrentRow.Index)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same confirm-and-delete pattern as DataGridView10, applied to the linked-invoice grid.
    ''' </summary>
    Private Sub DataGridView11_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView11.CellMouseDown
        If e.Button = MouseButtons.Right AndAlso DataGridView11.CurrentRow IsNot Nothing Then
            If MsgBox("ATTENZIONE!!!" & vbCrLf & "Eliminare Dati Fatture Collegate ID_Riga " & DataGridView11.Item(0, DataGridView11.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                DataGridView11.Rows.RemoveAt(DataGridView11.CurrentRow.Index)
            End If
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
    ''' <summary>
    ''' Appends one contract row: column 0 is the row ID, column 1 the invoice identifier from
    ''' TextBox41, column 2 the ComboBox58 choice, and columns 3 to 7 take TextBox103 down to
    ''' TextBox99. Every cell is written at RowCount - 1, so the routine relies on the new row being
    ''' the grid's last.
    ''' </summary>
    Private Sub AggiungiDatiContratto()
        DataGridView8.Rows.Add(1)
        DataGridView8.Item(0, DataGridView8.RowCount - 1).Value = DataGridView8.RowCount - 1
        DataGridView8.Item(1, DataGridView8.RowCount - 1).Value = TextBox41.Text
        DataGridView8.Item(2, DataGridView8.RowCount - 1).Value = ComboBox58.Text
        DataGridView8.Item(3, DataGridView8.RowCount - 1).Value = TextBox103.Text
        DataGridView8.Item(4, DataGridView8.RowCount - 1).Value = TextBox102.Text
        DataGridView8.Item(5, DataGridView8.RowCount - 1).Value = TextBox101.Text
        DataGridView8.Item(6, DataGridView8.RowCount - 1).Value = TextBox100.Text
        DataGridView8.Item(7, DataGridView8.RowCount - 1).Value = TextBox99.Text
        TabControl9.SelectedTab = TabPage44
        TabControl3.SelectedTab = TabPage16
        MsgBox("Dati Inseriti.", MsgBoxStyle.Information)
    End Sub
    Private Sub ResetDatiContratto()
        Try
            ' SelectionStart is the caret position in the combo's edit text, reused here as an
            ' item index. When it is not a valid index, for instance with an empty list, the
            ' assignment throws and the catch clears the text instead.
            ComboBox58.SelectedIndex = ComboBox58.SelectionStart
        Catch ex As Exception
            ComboBox58.Text = ""
        End Try
        ' The placeholder text is written back rather than left empty, matching the AAAA-MM-GG
        ' placeholder that Button8 and Button19 treat as no date entered for their own fields.
        TextBox103.Text = "AAAA-NN"
        TextBox102.Text = "AAAA-MM-GG"
        TextBox101.Text = ""
        TextBox100.Text = ""
        TextBox99.Text = ""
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
    ''' <summary>
    ''' Same column layout as AggiungiDatiContratto, filling DataGridView9 from ComboBox60 and
    ''' TextBox109 down to TextBox105.
    ''' </summary>
    Private Sub AggiungiDatiConvenzione()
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
    Private Sub ResetDatiConvenzione()
        Try
            ' Same SelectionStart-as-index reset as ResetDatiContratto; an invalid index falls
            ' into the catch and clears the text.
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
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        'Aggiunta Dati Ricezione
        If ComboBox57.Text <> "" Then
            AggiungiDatiRicezione()
            ResetDatiRicezione()
        Else
            MsgBox("Nessuna Linea Selezionata!", MsgBoxStyle.Exclamation)
        End If
    End Sub
    ''' <summary>
    ''' Same layout again for DataGridView10, from ComboBox57 and TextBox115 down to TextBox111.
    ''' </summary>
    Private Sub AggiungiDatiRicezione()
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
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        'Aggiunta Dati Fatture Collegate
        If ComboBox59.Text <> "" Then
            AggiungiDatiFattureCollegate()
            ResetDatiFattureCollegate()
        Else
            MsgBox("Nessuna Linea Selezionata!", MsgBoxStyle.Exclamation)
        End If
    End Sub
    ''' <summary>
    ''' Same layout for DataGridView11, from ComboBox59 and TextBox121 down to TextBox117.
    ''' </summary>
    Private Sub AggiungiDatiFattureCollegate()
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
    Private Sub TextBox123_Leave(sender As Object, e As EventArgs) Handles TextBox123.Leave
        ' Normalises the phase when focus leaves the box. Non-numeric text is cleared, and numeric
        ' text is floored by Int, so 12.8 becomes 12. Button7 then treats an empty box as no phase
        ' given.
        If Not IsNumeric(TextBox123.Text) Then
            TextBox123.Text = ""
        Else
            TextBox123.Text = Int(TextBox123.Text).ToString
        End If
    End Sub
    Private Sub TextBox123_TextChanged(sender As Object, e As EventArgs) Handles TextBox123.TextChanged

    End Sub
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        'Aggiunta Dati SAL
        If TextBox123.Text <> "" Then
            AggiungiDatiSAL()
            ' Only the phase box is cleared after adding, since this block has no separate reset
            ' routine.
            TextBox123.Text = ""
        Else
            MsgBox("Nessuna Fase Indicata!" & vbCrLf & "(Inserire un numero progressivo che identifica la fase di avanzamento.", MsgBoxStyle.Exclamation)
        End If
    End Sub
    ''' <summary>
    ''' Writes the row ID, the invoice identifier and the phase number into DataGridView12.
    ''' </summary>
    Private Sub AggiungiDatiSAL()
        DataGridView12.Rows.Add(1)
        DataGridView12.Item(0, DataGridView12.RowCount - 1).Value = DataGridView12.RowCount - 1
        DataGridView12.Item(1, DataGridView12.RowCount - 1).Value = TextBox41.Text
        DataGridView12.Item(2, DataGridView12.RowCount - 1).Value = TextBox123.Text
        TabControl9.SelectedTab = TabPage44
        TabControl3.SelectedTab = TabPage20
        MsgBox("Dati Inseriti.", MsgBoxStyle.Information)
    End Sub
    Private Sub DataGridView12_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView12.CellMouseDown
        If e.Button = MouseButtons.Right AndAlso DataGridView12.CurrentRow IsNot Nothing Then
            If MsgBox("ATTENZIONE!!!" & vbCrLf & "Eliminare Dati SAL ID_Riga " & DataGridView12.Item(0, DataGridView12.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                DataGridView12.Rows.RemoveAt(DataGridView12.CurrentRow.Index)
            End If
        End If
    End Sub
    Private Sub Button19_Click(sender As Object, e As EventArgs) Handles Button19.Click
        'Aggiunta DatiVeicoli
        If TextBox187.Text <> "AAAA-MM-GG" And TextBox185.Text <> "" Then
            ' Vehicle data is kept to one row per invoice. A second add for the same invoice asks
            ' to overwrite, and answering No leaves the grid unchanged.
            If FattibilitaInserimentoDatiVeicoli() = True Then
                AggiungiDatiVeicoli()
                ResetDatiVeicoli()
            Else
                If MsgBox("I Dati Veicoli della fattura " & TextBox41.Text & " risultano già inseriti." & vbCrLf & "Sovrascrivere i dati?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    ' Walks backwards so that RemoveAt does not shift rows still to be checked.
                    ' Every row of the invoice is removed before the new one is added.
                    For x As Integer = DataGridView19.RowCount - 1 To 0 Step -1
                        If DataGridView19.Item(1, x).Value = TextBox41.Text Then
                            DataGridView19.Rows.RemoveAt(x)
                        End If
                    Next
                    AggiungiDatiVeicoli()
                    ResetDatiVeicoli()
                End If
            End If
        Else
            MsgBox("Dati insufficienti per l'inserimento.", MsgBoxStyle.Exclamation)
        End If
    End Sub
    ''' <summary>
    ''' Returns False as soon as a row in DataGridView19 carries the current invoice identifier, and
    ''' True for an empty grid or no match. With no As clause the result is an Object holding a
    ''' Boolean, which the caller's = True comparison still handles.
    ''' </summary>
    Function FattibilitaInserimentoDatiVeicoli()
        For x As Integer = 0 To DataGridView19.RowCount - 1
            If DataGridView19.Item(1, x).Value = TextBox41.Text Then
                Return False
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Appends the row ID, the invoice identifier, the TextBox187 date and TextBox185 to
    ''' DataGridView19.
    ''' </summary>
    Private Sub AggiungiDatiVeicoli()
        DataGridView19.Rows.Add(1)
        DataGridView19.Item(0, DataGridView19.RowCount - 1).Value = DataGridView19.RowCount - 1
        DataGridView19.Item(1, DataGridView19.RowCount - 1).Value = TextBox41.Text
        DataGridView19.Item(2, DataGridView19.RowCount - 1).Value = TextBox187.Text
        DataGridView19.Item(3, DataGridView19.RowCount - 1).Value = TextBox185.Text
        TabControl9.SelectedTab = TabPage44
        TabControl3.SelectedTab = TabPage8
        MsgBox("Dati Inseriti.", MsgBoxStyle.Information)
    End Sub
    Private Sub ResetDatiVeicoli()
        TextBox187.Text = "AAAA-MM-GG"
        TextBox185.Text = ""
    End Sub
    Private Sub DataGridView19_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView19.CellMouseDown
        If e.Button = MouseButtons.Right AndAlso DataGridView19.CurrentRow IsNot Nothing Then
            If MsgBox("ATTENZIONE!!!" & vbCrLf & "Eliminare Dati Veicoli ID_Riga " & DataGridView19.Item(0, DataGridView19.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                DataGridView19.Rows.RemoveAt(DataGridView19.CurrentRow.Index)
            End If
        End If
    End Sub
    Private Sub DataGridView13_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView13.CellMouseDown
        If e.Button = MouseButtons.Right AndAlso DataGridView13.CurrentRow IsNot Nothing Then
            If MsgBox("ATTENZIONE!!!" & vbCrLf & "Eliminare il DDT ID_Riga " & DataGridView13.Item(0, DataGridView13.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                DataGridView13.Rows.RemoveAt(DataGridView13.CurrentRow.Index)
                ' Rebuilding the DDT list after the removal stops ComboBox25 from still offering
                ' the deleted DDT for carrier data.
                AssegnaNumeroDDT()
            End If
        End If
    End Sub
    Private Sub CheckBox26_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox26.CheckedChanged
        ' Panel55's controls can be used only while CheckBox26 is checked.
        If CheckBox26.Checked Then
            Panel55.Enabled = True
        Else
            Panel55.Enabled = False
        End If
    End Sub

    Private Sub ComboBox64_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox64.KeyPress
        ' Swallowing every key press stops ComboBox64 from taking typed text. Its value changes
        ' only through list selection or Button54, which clears it.
        e.Handled = True
    End Sub

    Private Sub ComboBox64_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox64.SelectedIndexChanged

    End Sub
    Private Sub DateTimePicker12_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker12.ValueChanged
        Dim mese As String = ""
        Dim giorno As String = ""
        ' Pads month and day to two digits, giving a year-month-day text. For example, month 3 and
        ' day 7 give -03-07 after the year, while month 11 stays 11.
        If DateTimePicker12.Value.Month < 10 Then
            mese = "0"
        End If
        If DateTimePicker12.Value.Day < 10 Then
            giorno = "0"
        End If
        TextBox127.Text = DateTimePicker12.Value.Year & "-" & mese & DateTimePicker12.Value.Month & "-" & giorno & DateTimePicker12.Value.Day
    End Sub
    ''' <summary>
    ''' Same padding, from DateTimePicker14 into TextBox144, which ResetDatiVettore sets back to
    ''' AAAA-MM-GG.
    ''' </summary>
    Private Sub DateTimePicker14_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker14.ValueChanged
        Dim mese As String = ""
        Dim giorno As String = ""
        If DateTimePicker14.Value.Month < 10 Then
            mese = "0"
        End If
        If DateTimePicker14.Value.Day < 10 Then
            giorno = "0"
        End If
        TextBox144.Text = DateTimePicker14.Value.Year & "-" & mese & DateTimePicker14.Value.Month & "-" & giorno & DateTimePicker14.Value.Day
    End Sub
    ''' <summary>
    ''' Same padding, from DateTimePicker13 into TextBox154.
    ''' </summary>
    Private Sub DateTimePicker13_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker13.ValueChanged
        Dim mese As String = ""
        Dim giorno As String = ""
        If DateTimePicker13.Value.Month < 10 Then
            mese = "0"
        End If
        If DateTimePicker13.Value.Day < 10 Then
            giorno = "0"
        End If
        TextBox154.Text = DateTimePicker13.Value.Year & "-" & mese & DateTimePicker13.Value.Month & "-" & giorno & DateTimePicker13.Value.Day
    End Sub
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        'Aggiunta DDT
        If TextBox129.Text <> "" AndAlso TextBox127.Text <> "AAAA-MM-GG" Then
            AggiungiDDT()
            ResetDDT()
            AssegnaNumeroDDT()
        Else
            MsgBox("Dati insufficienti!", MsgBoxStyle.Exclamation)
        End If
    End Sub
    Private Sub AssegnaNumeroDDT()
        ' Assigning a cell to this Integer converts it, so column 2 of matching rows is expected
        ' to hold numbers.
        Dim numeroDDT As Integer = 0
        ComboBox25.Items.Clear()
        ' Rebuilds ComboBox25 from scratch with column 2 of each DDT row belonging to the current
        ' invoice, in grid order.
        For riga = 0 To DataGridView13.RowCount - 1
            If DataGridView13.Item(1, riga).Value = TextBox41.Text Then
                numeroDDT = DataGridView13.Item(2, riga).Value
                ComboBox25.Items.Add(numeroDDT)
            End If
        Next
        ' With no matching DDT the list is empty, the index is invalid, and the catch clears the
        ' text, which makes Button18 refuse carrier data.
        Try
            ComboBox25.SelectedIndex = ComboBox25.SelectionStart
        Catch ex As Exception
            ComboBox25.Text = ""
        End Try
    End Sub
    Private Sub AggiungiDDT()
        DataGridView13.Rows.Add(1)
        DataGridView13.Item(0, DataGridView13.RowCount - 1).Value = DataGridView13.RowCount - 1
        DataGridView13.Item(1, DataGridView13.RowCount - 1).Value = TextBox41.Text
        ' Column 0 is the zero-based row index and column 2 the one-based DDT number. For example,
        ' the third row gets ID 2 and number 3. Neither is recalculated when a row is removed; a
        ' new DDT number follows the highest number already in the grid.
        DataGridView13.Item(2, DataGridView13.RowCount - 1).Value = ProssimoNumeroDDT()
        DataGridView13.Item(3, DataGridView13.RowCount - 1).Value = TextBox129.Text
        DataGridView13.Item(4, DataGridView13.RowCount - 1).Value = TextBox127.Text
        DataGridView13.Item(5, DataGridView13.RowCount - 1).Value = ComboBox64.Text
        TabControl9.SelectedTab = TabPage45
        TabControl4.SelectedTab = TabPage21
        MsgBox("Dati Inseriti.", MsgBoxStyle.Information)
    End Sub
    ''' <summary>
    ''' Scans every row, not only the current invoice's, so DDT numbers keep rising across invoices.
    ''' Cells that do not parse as integers are skipped, including the just-added row whose column 2
    ''' is still empty. Numbers 1, 4 and 2 give 5, and an empty grid gives 1.
    ''' </summary>
    Private Function ProssimoNumeroDDT() As Integer
        Dim massimo As Integer = 0
        Dim n As Integer
        For riga = 0 To DataGridView13.RowCount - 1
            If Integer.TryParse(Convert.ToString(DataGridView13.Item(2, riga).Value), n) AndAlso n > massimo Then
                massimo = n
            End If
        Next
        Return massimo + 1
    End Function
    Private Sub ResetDDT()
        ' Clears the DDT fields, puts the date placeholder back and returns ComboBox64 to a list
        ' entry or empty text.
        TextBox129.Text = ""
        TextBox127.Text = "AAAA-MM-GG"
        Try
            ComboBox64.SelectedIndex = ComboBox64.SelectionStart
        Catch ex As Exception
            ComboBox64.Text = ""
        End Try
    End Sub
    Private Sub Button54_Click(sender As Object, e As EventArgs) Handles Button54.Click
        ' Offers a way to empty ComboBox64, since its KeyPress handler blocks typing.
        ComboBox64.Text = ""
    End Sub
    Private Sub TextBox127_Enter(sender As Object, e As EventArgs) Handles TextBox127.Enter
        ' Entering removes the placeholder so the user types into an empty box. Leaving an empty
        ' box puts the placeholder back, so Button8 checks for the placeholder rather than for an
        ' empty string.
        If TextBox127.Text = "AAAA-MM-GG" Then
            TextBox127.Text = ""
        End If
    End Sub
    Private Sub TextBox127_Leave(sender As Object, e As EventArgs) Handles TextBox127.Leave
        If TextBox127.Text = "" Then
            TextBox127.Text = "AAAA-MM-GG"
        End If
    End Sub
    Private Sub TextBox127_TextChanged(sender As Object, e As EventArgs) Handles TextBox127.TextChanged

    End Sub
    Private Sub DataGridView12_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView12.CellContentClick

    End Sub
    Private Sub DataGridView13_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView13.CellContentClick

    End Sub
    Private Sub ComboBox25_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox25.SelectedIndexChanged

    End Sub
    Private Sub TextBox145_TextChanged(sender As Object, e As EventArgs) Handles TextBox145.TextChanged

    End Sub
    Private Sub CheckBox49_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox49.CheckedChanged
        ' Panel109's controls can be used only while CheckBox49 is checked.
        If CheckBox49.Checked Then
            Panel109.Enabled = True
        Else
            Panel109.Enabled = False
        End If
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
    Private Sub ResetDatiVettore()
        ' Returns the DDT choice to a list entry where the index is valid, otherwise clears it,
        ' then empties every carrier field.
        Try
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
        ' Date-time fields get the AAAA-MM-GGTHH:MM:SS placeholder, and TextBox144 gets the
        ' AAAA-MM-GG one that DateTimePicker14 overwrites.
        TextBox143.Text = "AAAA-MM-GGTHH:MM:SS"
        TextBox144.Text = "AAAA-MM-GG"
        TextBox145.Text = ""
        TextBox152.Text = ""
        TextBox151.Text = ""
        TextBox150.Text = ""
        TextBox149.Text = ""
        TextBox148.Text = ""
        Try
            ' Same SelectionStart-as-index reset for ComboBox65 as for the other combo boxes.
            ComboBox65.SelectedIndex = ComboBox65.SelectionStart
        Catch ex As Exception
            ComboBox65.Text = ""
        End Try
        TextBox146.Text = "AAAA-MM-GGTHH:MM:SS"
    End Sub

End Class
