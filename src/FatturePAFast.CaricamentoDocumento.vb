' Handles the price box with its VAT removal, resets the form for a new document, lists saved
' documents and loads a chosen one back into the form. RiempiElencoFatture fills DataGridView4
' from tables whose names end in the PA12 or PR12 suffix chosen with RadioButton4, one row per
' FattureElettroniche record of the year in NumericUpDown1. A double-click then runs
' CaricaDocumento, which takes the invoice ID and other keys from the current row and reads the
' header, general data, fund, payment and line tables into the controls. FatturaCaricata holds the
' state: CaricaDocumento sets it to 1, which blocks renumbering in Button2_Click, and
' ResettaDocumento sets it back to 0. Both database routines open the shared objConnection when it
' is closed and close it when they finish.
Imports System.Data.OleDb

Partial Public Class FatturePAFast
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The first character may be a digit, minus sign (45), dot (46) or backspace (8); once the box
    ''' has text, only digits, backspace and comma (44) pass, and setting e.Handled drops any other
    ''' key. So "-5,5" can be typed, while a dot is accepted only as the first character.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        If TextBox5.Text.Length = 0 Then
            'intero
            If (Not (IsNumeric(e.KeyChar)) And Not (Asc(e.KeyChar)) = 45 And Not (Asc(e.KeyChar)) = 8 And Not (Asc(e.KeyChar)) = 46) Then e.Handled = True
        Else
            'decimale
            If (Not (IsNumeric(e.KeyChar)) And Not (Asc(e.KeyChar)) = 8 And Not (Asc(e.KeyChar)) = 44) Then e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Leaving the box turns an empty text or a bare "0" into "0,00". The text is then split on
    ''' commas: "12,5" gives two parts (UBound 1) and stays, while "1,2,3" gives three parts (UBound
    ''' 2), so the box is reset to "0,00" and a message is shown.
    ''' </summary>
    Private Sub TextBox5_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Leave
        If TextBox5.Text = "" Or TextBox5.Text = "0" Then
            TextBox5.Text = "0,00"
        End If
        Dim SplittaCifra() As String
        Dim UboundSplit As Integer
        SplittaCifra = Split(TextBox5.Text, ",")
        UboundSplit = UBound(SplittaCifra)
        If UboundSplit > 1 Then
            TextBox5.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    ''' <summary>
    ''' Clicking the "0,00" placeholder empties the box, so the next key is judged by the
    ''' first-character rule of TextBox5_KeyPress.
    ''' </summary>
    Private Sub TextBox5_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox5.MouseClick
        If TextBox5.Text = "0,00" Then
            TextBox5.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' TextBox162 first gets the typed price with dots turned to commas; ScopropoIVA then
    ''' overwrites it only when CheckBox1 is checked. Any exception from either step is swallowed,
    ''' so typing goes on.
    ''' </summary>
    Private Sub TextBox5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged
        Try
            TextBox162.Text = TextBox5.Text.Replace(".", ",")
            ScopropoIVA()
        Catch EX As Exception

        End Try
    End Sub

    ''' <summary>
    ''' With CheckBox1 checked the price in TextBox5 includes VAT, and TextBox162 gets it without
    ''' the VAT of the rate in ComboBox4, to three decimals, as the "Scorpora IVA" button of the
    ''' invoice forms does: 12,20 at 22 gives 10. Unchecked, TextBox162 keeps the price as copied.
    ''' </summary>
    Private Sub ScopropoIVA()
        If Not CheckBox1.Checked Then Exit Sub
        Dim Lordo As Double
        Dim PercIVA As Double
        ' A text that does not parse, such as a lone "-" or ",", ends here and TextBox162 keeps
        ' the plain copy. Double.TryParse uses the current culture, so the comma is read as the
        ' decimal mark only under a culture that uses it.
        If Not Double.TryParse(TextBox5.Text.Replace(".", ","), Lordo) Then Exit Sub
        ' The result of this parse is not tested: an unparsable rate leaves PercIVA at 0, the
        ' divisor is 1 and TextBox162 gets the price itself, rounded to three decimals.
        Double.TryParse(ComboBox4.Text.Replace(".", ","), PercIVA)
        ' Worked: 100 at rate 10 gives 100 / 1,1 = 90,90909..., rounded to 90,909. The Double
        ' becomes the box's text in the current culture.
        TextBox162.Text = Math.Round(Lordo / (1 + (PercIVA / 100)), 3, MidpointRounding.AwayFromZero)
    End Sub

    ''' <summary>
    ''' A new document, as the form stands once opened: FatturaCaricata is cleared first so the date
    ''' and numbering routines run again; the seller comes back from the saved header, the buyer,
    ''' lines, withholding and fund are emptied, and date and numbers are today's next.
    ''' </summary>
    Private Sub ResettaDocumento()
        FatturaCaricata = 0
        ' The current transmission type becomes the baseline in TipoTrasmissionePreModifica, as
        ' CaricaDocumento also does before reading a saved document.
        TipoTrasmissionePreModifica = TipoTrasmissione
        ' TextBox9 holds the ID of a loaded invoice, put there by CaricaDocumento from the list,
        ' so a new document starts with no ID.
        TextBox9.Text = ""
        Inizializzagriglie()
        cancellariga()
        Button10.Visible = False
        CheckBox3.Checked = False
        RiempiComboboxRegimeFiscale()
        CaricaIntestazione()
        ResetDestinatario()
        CaricaIBAN()
        RadioButton5.Checked = True
        RadioButton17.Checked = True
        ResetRitenuta()
        ResetPrevidenza()
        riempicomboNumerazione()
        ComboBox9.SelectedIndex = 0
        ' Label and colour return to insert mode; CaricaDocumento sets "MODIFICA DOCUMENTO" on
        ' green.
        Button51.Text = "INSERIMENTO DOCUMENTO"
        Button51.BackColor = SystemColors.Control
        ' Today's date is set before DocumentoAttuale, numerofattura and VisualizzazioneXML run.
        DateTimePicker1.Value = Date.Today
        DocumentoAttuale()
        numerofattura()
        VisualizzazioneXML()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If MsgBox("La funzione si preparerà per l'inserimento di un nuovo documento." + vbNewLine + "Tutti i dati inseriti e non salvati andranno persi. Continuare?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ResettaDocumento()
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' While a document is loaded (FatturaCaricata = 1) its number cannot be changed here; the
        ' button acts only on a new document.
        If FatturaCaricata = 1 Then Exit Sub
        Dim NuovoNumero As Object

        If MsgBox("Assegnare un nuovo numero alla fattura corrente?" + vbNewLine + "(Il numero dovrà essere superiore a " + TextBox75.Text + ")", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            NuovoNumero = InputBox("Nuovo numero Fattura")
            ' InputBox returns an empty string on Cancel, which IsNumeric rejects like any other
            ' non-numeric entry, so TextBox75 changes only for a number such as "15".
            If IsNumeric(NuovoNumero) = True Then
                TextBox75.Text = NuovoNumero
            End If
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        RiempiElencoFatture()
    End Sub

    Private Sub RadioButton4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton4.CheckedChanged

        ' The suffix set here is appended to every table name in RiempiElencoFatture: checked
        ' gives DocFtPAPA12 and FattureElettronichePA12, unchecked the PR12 tables. CheckedChanged
        ' fires on unchecking too, so either change reloads the list.
        If RadioButton4.Checked = True Then
            TipoTrasmissioneRicerca = "PA12"
        Else
            TipoTrasmissioneRicerca = "PR12"
        End If

        RiempiElencoFatture()

    End Sub

    ''' <summary>
    ''' A new year reloads the list, since every query in RiempiElencoFatture filters on Anno =
    ''' NumericUpDown1.Value.
    ''' </summary>
    Private Sub NumericUpDown1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown1.ValueChanged
        RiempiElencoFatture()
    End Sub

    ''' <summary>
    ''' Builds DataGridView4 with one row per FattureElettroniche record whose DOC matches a DocFtPA
    ''' document and whose Anno is the chosen year, documents taken in ID order. Counts are read
    ''' first and drive the loops, so the readers advance a counted number of times instead of
    ''' testing Read.
    ''' </summary>
    Private Sub RiempiElencoFatture()

        Dim Query As Object
        Dim objCMD As OleDbCommand
        Dim objREADER As OleDbDataReader
        Dim ConteggioTotale As Integer

        ' Grid and TextBox10, which DataGridView4_CellClick fills, are emptied first so a reload
        ' does not mix old rows.
        DataGridView4.Rows.Clear()
        TextBox10.Text = ""

        ' The shared connection is opened only if closed and is closed at the end of the method.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        ' Table names are built by concatenation while values go through "?" markers. OleDb binds
        ' "?" by position, not by the "@" names, so the AddWithValue calls must follow the order
        ' of the markers.
        Query = "SELECT Count(*) FROM DocFtPA" & TipoTrasmissioneRicerca
        objCMD = New OleDbCommand(Query, objConnection)
        objREADER = objCMD.ExecuteReader()
        objREADER.Read()
        ConteggioTotale = objREADER.Item(0)
        objREADER.Close()

        ' With no documents at all, or none for the year, nothing more is read and the grid stays
        ' empty.
        If ConteggioTotale > 0 Then

            Query = "SELECT Count(*) FROM DocFtPA" & TipoTrasmissioneRicerca & " WHERE Anno=?"
            Dim objCMD2 As OleDbCommand = New OleDbCommand(Query, objConnection)
            objCMD2.Parameters.AddWithValue("@Anno", NumericUpDown1.Value)
            Dim objREADER2 As OleDbDataReader = objCMD2.ExecuteReader()
            objREADER2.Read()
            Dim Conteggio As Integer = objREADER2.Item(0)
            objREADER2.Close()

            If Conteggio > 0 Then

                Query = "SELECT * FROM DocFtPA" & TipoTrasmissioneRicerca & " WHERE Anno=? ORDER BY ID ASC"
                Dim objCMD3 As OleDbCommand = New OleDbCommand(Query, objConnection)
                objCMD3.Parameters.AddWithValue("@Anno", NumericUpDown1.Value)
                Dim objREADER3 As OleDbDataReader = objCMD3.ExecuteReader()

                ' Read is called Conteggio times, relying on the count query and this select
                ' matching the same rows.
                For A = 0 To Conteggio - 1
                    objREADER3.Read()

                    Query = "SELECT Count(*) FROM FattureElettroniche" & TipoTrasmissioneRicerca & " WHERE DOC=? AND Anno=?"
                    Dim objCMD4 As OleDbCommand = New OleDbCommand(Query, objConnection)
                    objCMD4.Parameters.AddWithValue("@DOC", objREADER3.Item(0))
                    objCMD4.Parameters.AddWithValue("@Anno", NumericUpDown1.Value)
                    Dim objREADER4 As OleDbDataReader = objCMD4.ExecuteReader()
                    objREADER4.Read()
                    Dim ConteggioB As Integer = objREADER4.Item(0)
                    objREADER4.Close()

                    ' A document with ConteggioB records gets ConteggioB grid rows; one with none
                    ' for the year adds no row.
                    For B = 0 To ConteggioB - 1
                        Dim objREADER5 As OleDbDataReader = Nothing
                        Try

                            ' The row is added as the first step, so if a later read fails it
                            ' stays in the grid with only the columns filled so far. Column 0
                            ' takes the document's field 0, and columns 1 and 2 take its fields 2
                            ' and 1, swapped; CaricaDocumento puts column 2 in TextBox57 and
                            ' column 1 in TextBox147.
                            DataGridView4.Rows.Add(1)
                            DataGridView4.Item(0, DataGridView4.RowCount - 1).Value = objREADER3.Item(0)
                            DataGridView4.Item(1, DataGridView4.RowCount - 1).Value = objREADER3.Item(2)
                            DataGridView4.Item(2, DataGridView4.RowCount - 1).Value = objREADER3.Item(1)

                            ' This query filters on DOC and year and reads the B-th record, so
                            ' each grid row added for the same document shows its own record.
                            Query = "SELECT * FROM FattureElettroniche" & TipoTrasmissioneRicerca & " WHERE DOC=? AND Anno=? ORDER BY ID ASC"
                            Dim objCMD5 As OleDbCommand = New OleDbCommand(Query, objConnection)
                            objCMD5.Parameters.AddWithValue("@DOC", objREADER3.Item(0))
                            objCMD5.Parameters.AddWithValue("@Anno", NumericUpDown1.Value)
                            objREADER5 = objCMD5.ExecuteReader()

                            ' Read is called B + 1 times, so for B = 2 the third record in ID
                            ' order is current.
                            For R = 0 To B
                                objREADER5.Read()
                            Next

                            ' Column 3 gets the record's first field, which CaricaDocumento uses
                            ' as IDFattura in every query. Column 4 joins fields 2 and 6 with a
                            ' slash; CaricaDocumento looks for "/PA" to "/PE" in it and strips
                            ' them to get the number.
                            DataGridView4.Item(3, DataGridView4.RowCount - 1).Value = objREADER5.Item(0)
                            DataGridView4.Item(4, DataGridView4.RowCount - 1).Value = objREADER5.Item(2) & "/" & objREADER5.Item(6)

                            ' Month and day below 10 get a leading zero, so year 2023, month 7,
                            ' day 5 gives "2023-07-05", the fixed layout CaricaDocumento slices by
                            ' position.
                            Dim mese = ""
                            Dim giorno = ""
                            If objREADER5.Item(4) < 10 Then mese = "0"
                            If objREADER5.Item(5) < 10 Then giorno = "0"
                            DataGridView4.Item(5, DataGridView4.RowCount - 1).Value = objREADER5.Item(3) & "-" & mese & objREADER5.Item(4) & "-" & giorno & objREADER5.Item(5)


                            ' Column 7 is the text DataGridView4_CellClick copies into TextBox10.
                            DataGridView4.Item(7, DataGridView4.RowCount - 1).Value = objREADER5.Item(13)
                            DataGridView4.Item(8, DataGridView4.RowCount - 1).Value = objREADER5.Item(14)
                            objREADER5.Close()

                            ' Column 6 comes from the first IntestazioneSalvaCC row with the same
                            ' IDFattura; CaricaDocumento selects it in ComboBox2 when that list
                            ' holds it.
                            Query = "SELECT * FROM FattureElettroniche" & TipoTrasmissioneRicerca & "IntestazioneSalvaCC WHERE IDFattura=?"
                            Dim objCMD9 As OleDbCommand = New OleDbCommand(Query, objConnection)
                            objCMD9.Parameters.AddWithValue("@IDFattura", DataGridView4.Item(3, DataGridView4.RowCount - 1).Value)
                            Dim objREADER9 As OleDbDataReader = objCMD9.ExecuteReader()

                            objREADER9.Read()

                            DataGridView4.Item(6, DataGridView4.RowCount - 1).Value = objREADER9.Item(6)
                            objREADER9.Close()

                        Catch ex As Exception
                            ' On a failure only objREADER5 is closed, if still open, and the loop
                            ' goes on with the next record.
                            If objREADER5 IsNot Nothing AndAlso Not objREADER5.IsClosed Then objREADER5.Close()
                        End Try
                    Next
                Next
                objREADER3.Close()
            End If
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

    End Sub

    Private Sub DataGridView4_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView4.CellClick
        ' Collapses a doubled ".00" before "<" in column 7. For example "100.00.00<" becomes
        ' "100.00<". An empty cell gives an empty box.
        If DataGridView4.CurrentRow Is Nothing Then Exit Sub
        TextBox10.Text = Convert.ToString(DataGridView4.Item(7, DataGridView4.CurrentRow.Index).Value).Replace(".00.00<", ".00<")
    End Sub

    Private Sub DataGridView4_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView4.CellContentClick

    End Sub

    ''' <summary>
    ''' The row loaded is whichever is current after the answer; CaricaDocumento reads all its keys
    ''' from DataGridView4.CurrentRow.
    ''' </summary>
    Private Sub DataGridView4_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView4.CellDoubleClick
        If MsgBox("Caricare il documento selezionato?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            CaricaDocumento()
        End If

    End Sub

    ''' <summary>
    ''' Fills the form from the saved tables of the invoice whose ID is in column 3 of the current
    ''' grid row. Sections run in order: the DT, CP and CC header tables, general data, fund,
    ''' payment and lines, each opening objConnection only if closed; it is closed once at the end.
    ''' Queries use TipoTrasmissione, not the list's TipoTrasmissioneRicerca.
    ''' </summary>
    Private Sub CaricaDocumento()

        Inizializzagriglie()
        ' FatturaCaricata = 1 blocks renumbering in Button2_Click until ResettaDocumento clears
        ' it.
        FatturaCaricata = 1

        Dim objCMD As OleDbCommand
        Dim objCMD2 As OleDbCommand
        Dim objCMD3 As OleDbCommand
        Dim objCMD4 As OleDbCommand
        Dim objCMD5 As OleDbCommand
        Dim objCMD9 As OleDbCommand
        Dim objREADER As OleDbDataReader
        Dim objREADER2 As OleDbDataReader
        Dim objREADER3 As OleDbDataReader
        Dim objREADER4 As OleDbDataReader
        Dim objREADER5 As OleDbDataReader
        Dim objREADER9 As OleDbDataReader

        ' The list's PA12/PR12 choice is copied to RadioButton1 or RadioButton2 before
        ' TipoTrasmissione is read below.
        If RadioButton4.Checked = True Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If

        TextBox57.Text = DataGridView4.Item(2, DataGridView4.CurrentRow.Index).Value
        TextBox147.Text = DataGridView4.Item(1, DataGridView4.CurrentRow.Index).Value

        riempicomboNumerazione()

        TextBox9.Text = DataGridView4.Item(3, DataGridView4.CurrentRow.Index).Value

        ' Each suffix picks an index counted from ComboBox6.SelectionStart: with that at 0,
        ' "12/PC" selects index 2. If more than one suffix occurs the last check wins; if none
        ' does, ComboBox6 keeps its selection.
        If DataGridView4.Item(4, DataGridView4.CurrentRow.Index).Value.ToString.Contains("/PA") Then ComboBox6.SelectedIndex = ComboBox6.SelectionStart
        If DataGridView4.Item(4, DataGridView4.CurrentRow.Index).Value.ToString.Contains("/PB") Then ComboBox6.SelectedIndex = ComboBox6.SelectionStart + 1
        If (DataGridView4.Item(4, DataGridView4.CurrentRow.Index).Value.ToString.Contains("/PC")) Then ComboBox6.SelectedIndex = ComboBox6.SelectionStart + 2
        If DataGridView4.Item(4, DataGridView4.CurrentRow.Index).Value.ToString.Contains("/PD") Then ComboBox6.SelectedIndex = ComboBox6.SelectionStart + 3
        If DataGridView4.Item(4, DataGridView4.CurrentRow.Index).Value.ToString.Contains("/PE") Then ComboBox6.SelectedIndex = ComboBox6.SelectionStart + 4

        ' "12/PC" leaves "12" in TextBox75; a value without these suffixes is copied whole.
        TextBox75.Text = DataGridView4.Item(4, DataGridView4.CurrentRow.Index).Value.ToString.Replace("/PA", "").Replace("/PB", "").Replace("/PC", "").Replace("/PD", "").Replace("/PE", "")

        ' Column 5 is always "yyyy-MM-dd", as built in RiempiElencoFatture, so fixed offsets work.
        ' "2023-07-05" becomes 5 July 2023, built from year, month and day whatever the culture.
        DateTimePicker1.Value = New Date(CInt(DataGridView4.Item(5, DataGridView4.CurrentRow.Index).Value.ToString.Substring(0, 4)), CInt(DataGridView4.Item(5, DataGridView4.CurrentRow.Index).Value.ToString.Substring(5, 2)), CInt(DataGridView4.Item(5, DataGridView4.CurrentRow.Index).Value.ToString.Substring(8, 2)))

        TipoTrasmissionePreModifica = TipoTrasmissione

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim Query As Object
        ' Holds TextBox6's value from the DT table so it can be written back after the CP block
        ' and ComboBox2.
        Dim IndirizzoPOPScheda = ""

        '---------------------> SCHEDA CEDENTE

        Query = "SELECT * FROM FattureElettroniche" + TipoTrasmissione + "IntestazioneSalvaDT WHERE IDFattura=?"
        ' Only the first row for this IDFattura is read, as in each header section below.
        objCMD9 = New OleDbCommand(Query, objConnection)
        objCMD9.Parameters.AddWithValue("@IDFattura", DataGridView4.Item(3, DataGridView4.CurrentRow.Index).Value)
        objREADER9 = objCMD9.ExecuteReader()

        objREADER9.Read()
        TextBox14.Text = objREADER9.Item(3)
        TextBox4.Text = objREADER9.Item(4)
        TextBox209.Text = objREADER9.Item(9)
        TextBox6.Text = objREADER9.Item(6)
        IndirizzoPOPScheda = objREADER9.Item(6)
        objREADER9.Close()
        '---------------------> SCHEDA CESSIONE PRESTAZIONE

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Query = "SELECT * FROM FattureElettroniche" + TipoTrasmissione + "IntestazioneSalvaCP WHERE IDFattura=?"

        objCMD4 = New OleDbCommand(Query, objConnection)
        objCMD4.Parameters.AddWithValue("@IDFattura", DataGridView4.Item(3, DataGridView4.CurrentRow.Index).Value)
        objREADER4 = objCMD4.ExecuteReader()

        objREADER4.Read()

        ComboBox1.SelectedItem = objREADER4.Item(2)
        TextBox3.Text = objREADER4.Item(3)
        TextBox13.Text = objREADER4.Item(6)
        ' RegFisc holds the list's text ("RF18 Altro"), as Fatture Elettroniche PA/PR read it; the
        ' XML takes its code.
        TextBox22.Text = objREADER4.Item(15).ToString.Split(" "c)(0)

        ' The first list entry whose text contains the stored RegFisc value is selected; if none
        ' does, ComboBox61 keeps its selection.
        For count = 0 To ComboBox61.Items.Count - 1
            If ComboBox61.Items(count).ToString.Contains(objREADER4.Item(15)) Then
                ComboBox61.SelectedIndex = count
                Exit For
            End If
        Next

        TextBox23.Text = objREADER4.Item(16)
        TextBox24.Text = objREADER4.Item(17)
        TextBox25.Text = objREADER4.Item(18)
        TextBox26.Text = objREADER4.Item(19)
        TextBox27.Text = objREADER4.Item(20)
        TextBox7.Text = objREADER4.Item(21)

        ' Only "SI" in field 28 ticks CheckBox3 and fills TextBox11, TextBox12 and ComboBox8; any
        ' other value leaves these controls as they were, which after ResettaDocumento means
        ' unticked.
        If objREADER4.Item(28) = "SI" Then
            CheckBox3.Checked = True
            TextBox11.Text = objREADER4.Item(29)
            TextBox12.Text = objREADER4.Item(30)
            ComboBox8.SelectedItem = objREADER4.Item(36)
        End If
        objREADER4.Close()

        ' Only a listed value, as in riempidaticlienti (Mono drops the selection for others).
        If ComboBox2.Items.Contains(DataGridView4.Item(6, DataGridView4.CurrentRow.Index).Value) Then ComboBox2.SelectedItem = DataGridView4.Item(6, DataGridView4.CurrentRow.Index).Value

        ' Emptying first makes the next assignment a real change, so TextChanged fires even when
        ' TextBox6 already shows the value; the DT value then replaces whatever the steps in
        ' between left there.
        TextBox6.Text = ""
        TextBox6.Text = IndirizzoPOPScheda

        '---------------------> SCHEDA CESSIONE CESSIONARIO

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Query = "SELECT * FROM FattureElettroniche" + TipoTrasmissione + "IntestazioneSalvaCC WHERE IDFattura=?"
        objCMD = New OleDbCommand(Query, objConnection)
        objCMD.Parameters.AddWithValue("@IDFattura", DataGridView4.Item(3, DataGridView4.CurrentRow.Index).Value)
        objREADER = objCMD.ExecuteReader()

        objREADER.Read()
        ComboBox7.SelectedItem = objREADER.Item(2)
        TextBox56.Text = objREADER.Item(3)
        ' TextBox56 falls back to field 4 only when field 3 gives an empty text.
        If TextBox56.Text = "" Then TextBox56.Text = objREADER.Item(4)

        TextBox54.Text = objREADER.Item(6)
        TextBox63.Text = objREADER.Item(11)
        TextBox62.Text = objREADER.Item(12)
        TextBox61.Text = objREADER.Item(13)
        TextBox60.Text = objREADER.Item(14)
        TextBox59.Text = objREADER.Item(15)
        TextBox8.Text = objREADER.Item(16)
        objREADER.Close()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        '---------------------> CORPO DATI GENERALI DI DOC GENERICO

        Try
            ' The columns are listed, so the Item indexes below follow this order: 3 is
            ' TipoDocumento, 8 to 11 are Ritenuta, ImportoRitenuta, AliquotaRitenuta and
            ' CausaleRitenuta. A failure in this block is caught, the reader is closed and loading
            ' goes on with the fund section.
            Query = "SELECT ID,IDFattura,IDFatt,"
            Query = Query + "TipoDocumento,Divisa,Data,Numero,"
            Query = Query + "Numerazione,Ritenuta,ImportoRitenuta,AliquotaRitenuta,"
            Query = Query + "CausaleRitenuta,Bollo,ImportoTotDocumento,Arrotondamento,"
            Query = Query + " Causale,Art73 FROM FattureElettroniche" + TipoTrasmissione + "CorpoSalvaDatiGeneraliDG WHERE IDFattura=?"
            objCMD5 = New OleDbCommand(Query, objConnection)
            objCMD5.Parameters.AddWithValue("@IDFattura", DataGridView4.Item(3, DataGridView4.CurrentRow.Index).Value)
            objREADER5 = objCMD5.ExecuteReader()

            objREADER5.Read()

            ' TD01 to TD06 map to consecutive indexes counted from ComboBox9.SelectionStart, TD04
            ' to offset 3; any other code leaves ComboBox9 as it is.
            Select Case objREADER5.Item(3)
                Case "TD01"
                    ComboBox9.SelectedIndex = ComboBox9.SelectionStart + 0
                Case "TD02"
                    ComboBox9.SelectedIndex = ComboBox9.SelectionStart + 1
                Case "TD03"
                    ComboBox9.SelectedIndex = ComboBox9.SelectionStart + 2
                Case "TD04"
                    ComboBox9.SelectedIndex = ComboBox9.SelectionStart + 3
                Case "TD05"
                    ComboBox9.SelectedIndex = ComboBox9.SelectionStart + 4
                Case "TD06"
                    ComboBox9.SelectedIndex = ComboBox9.SelectionStart + 5
            End Select

            ' Any Ritenuta value other than "NO" both ticks CheckBox2 and is selected in
            ' ComboBox13; "NO" resets the withholding controls to their first index and "0.00".
            If objREADER5.Item(8) <> "NO" Then
                CheckBox2.Checked = True
                ComboBox13.SelectedItem = objREADER5.Item(8).ToString
                TextBox76.Text = objREADER5.Item(9).ToString
                TextBox77.Text = objREADER5.Item(10).ToString
                ComboBox14.SelectedItem = objREADER5.Item(11).ToString
            Else
                CheckBox2.Checked = False
                ComboBox13.SelectedIndex = ComboBox13.SelectionStart
                TextBox76.Text = "0.00"
                TextBox77.Text = "0.00"
                ComboBox14.SelectedIndex = ComboBox14.SelectionStart
            End If

            objREADER5.Close()

        Catch ex As Exception
            If objREADER5 IsNot Nothing AndAlso Not objREADER5.IsClosed Then objREADER5.Close()
        End Try


        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Query = "SELECT count(*) FROM FattureElettroniche" + TipoTrasmissione + "CorpoSalvaDatiGeneraliCP WHERE IDFattura=?"
        objCMD2 = New OleDbCommand(Query, objConnection)
        objCMD2.Parameters.AddWithValue("@IDFattura", DataGridView4.Item(3, DataGridView4.CurrentRow.Index).Value)
        objREADER2 = objCMD2.ExecuteReader()

        objREADER2.Read()

        Dim TotaleCassaPrev As Integer = objREADER2.Item(0)
        objREADER2.Close()

        If TotaleCassaPrev > 0 Then
            CheckBox10.Checked = True
            Query = "SELECT ID,IDFattura,IDFatt,Tipo,Importo,"
            Query = Query + "Aliquota,Imponibile,AliquotaIVA,Ritenuta,Natura,RifAmministrazione FROM FattureElettroniche" + TipoTrasmissione + "CorpoSalvaDatiGeneraliCP WHERE IDFattura=?"
            objCMD3 = New OleDbCommand(Query, objConnection)
            objCMD3.Parameters.AddWithValue("@IDFattura", DataGridView4.Item(3, DataGridView4.CurrentRow.Index).Value)
            objREADER3 = objCMD3.ExecuteReader()

            ' Every record writes the same controls, so with two records the second one is what
            ' stays on screen.
            For X = 0 To TotaleCassaPrev - 1
                objREADER3.Read()
                ComboBox16.SelectedItem = objREADER3.Item(3).ToString
                TextBox83.Text = objREADER3.Item(4).ToString
                TextBox82.Text = objREADER3.Item(5).ToString
                TextBox81.Text = objREADER3.Item(6).ToString
                TextBox84.Text = objREADER3.Item(7).ToString
                ComboBox15.SelectedItem = objREADER3.Item(8).ToString
                TextBox85.Text = objREADER3.Item(9).ToString
                TextBox86.Text = objREADER3.Item(10).ToString
            Next

            objREADER3.Close()
        Else
            CheckBox10.Checked = False
            ComboBox16.SelectedIndex = ComboBox16.SelectionStart
            TextBox83.Text = "0.00"
            TextBox82.Text = "0.00"
            TextBox81.Text = "0.00"
            TextBox84.Text = "0.00"
            ComboBox15.SelectedIndex = ComboBox15.SelectionStart
            TextBox85.Text = ""
            ' ComboBox62 is reset only on this branch; the loaded branch does not set it.
            ComboBox62.SelectedIndex = ComboBox62.SelectionStart
            TextBox86.Text = ""
        End If

        '---------------------> CORPO PAGAMENTO

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Query = "SELECT * FROM FattureElettroniche" + TipoTrasmissione + "CorpoSalvaDatiPagamento WHERE IDFattura=?"
        objCMD = New OleDbCommand(Query, objConnection)
        objCMD.Parameters.AddWithValue("@IDFattura", DataGridView4.Item(3, DataGridView4.CurrentRow.Index).Value)

        Dim objREADER30 As OleDbDataReader = objCMD.ExecuteReader()
        objREADER30.Read()

        TextBox196.Text = objREADER30.Item(16)
        ' Only MP01 sets CodPagamento and hides Panel22; any other code shows the panel, with MP05
        ' selecting RadioButton5, MP08 RadioButton6, and other codes leaving the radio buttons as
        ' they were.
        If objREADER30.Item(5).ToString = "MP01" Then
            CodPagamento = "MP01"
            Panel22.Visible = False
        Else
            Panel22.Visible = True

            If objREADER30.Item(5) = "MP05" Then
                RadioButton5.Checked = True
            End If

            If objREADER30.Item(5) = "MP08" Then
                RadioButton6.Checked = True
            End If
        End If

        ' Only TP01, TP02 and TP03 select a radio button. Any other value leaves them as they
        ' were.
        If objREADER30.Item(3) = "TP01" Then RadioButton15.Checked = True
        If objREADER30.Item(3) = "TP02" Then RadioButton17.Checked = True
        If objREADER30.Item(3) = "TP03" Then RadioButton16.Checked = True
        objREADER30.Close()

        '---------------------> CORPO DATI GENERALI DELLE FATTURE
        DataGridView1.Rows.Clear()
        ' The lines grid is emptied before riempirighefattura refills it.
        riempirighefattura()

        For X = 0 To DataGridView1.RowCount - 1
            ' Column 1 of each line goes through ControlloDecimali and its commas become dots, so
            ' a returned "10,50" is stored as "10.50".
            DataGridView1.Rows(X).Cells(1).Value = ControlloDecimali(DataGridView1.Rows(X).Cells(1).Value.ToString).Replace(",", ".")
        Next
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        ' Loading ends on TabPage1 with the button in modify mode on green, the state
        ' ResettaDocumento reverses.
        TabControl1.SelectedTab = TabPage1

        Button51.Text = "MODIFICA DOCUMENTO"
        Button51.BackColor = Color.Green

    End Sub

End Class
