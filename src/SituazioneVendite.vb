' Lists sales lines from the StatCli table of an Access database for a chosen date range, with
' optional filters on customer, employee, barcode and description, and sums the line amounts by
' payment type. When the form is shown, it sets the start date and fills the customer and employee
' combo pairs. Button4 clears the grid and runs cerca, which builds a count query and a select
' query with the same conditions, binds the barcode and description values as positional
' parameters, fills the grid and writes the totals. All queries share one connection, which is
' opened the first time it is needed and left open between calls. Users other than
' "Amministratore" see only rows whose CH is 'S'.
Imports System.Data.OleDb

Public Class SituazioneVendite
    ''' <summary>
    ''' The Data Source is the path that is in Principale.TextBox5 when this form is created, so
    ''' later edits to that box do not reach this connection.
    ''' </summary>
    Private objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' These running totals by payment type are reset at the start of each cerca run and shown in
    ''' TextBox2 to TextBox4.
    ''' </summary>
    Dim TOTcontanti As Double
    Dim TOTAssegni As Double
    Dim TOTCarta As Double


    Private Sub SituazioneVendite_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' cerca adds its rows at indexes 0 to count−1 and writes to those indexes, so the grid
        ' must be empty before it runs.
        DataGridView1.Rows.Clear()
        cerca()

    End Sub

    ''' <summary>
    ''' Keeps the start date from passing the end date. Setting the value back raises this event
    ''' again, and the second time the condition is false.
    ''' </summary>
    Private Sub DateTimePicker1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged
        If DateTimePicker1.Value.Date > DateTimePicker2.Value.Date Then
            DateTimePicker1.Value = DateTimePicker2.Value
        End If
    End Sub
    Private Sub DateTimePicker2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker2.ValueChanged
        If DateTimePicker2.Value.Date < DateTimePicker1.Value.Date Then
            DateTimePicker2.Value = DateTimePicker1.Value
        End If
    End Sub

    Private Sub cerca()
        TOTcontanti = 0
        TOTAssegni = 0
        TOTCarta = 0
        Dim cmdReport As OleDbCommand
        Dim DataA, data1 As String
        Dim datax As Date = DateTimePicker1.Value
        ' The date is built as month/day/year because Jet reads #...# literals that way. For
        ' example, 5 March becomes #3/5/yyyy# whatever the PC's regional settings are.
        data1 = datax.Month & "/" & datax.Day & "/" & datax.Year
        datax = DateTimePicker2.Value
        DataA = datax.Month & "/" & datax.Day & "/" & datax.Year
        Dim drReport As OleDbDataReader
        Dim FiltroClienti, FiltroBarcode, FiltroDipendenti, FiltroDescrizione, filtraGG As String
        Dim flag As Integer
        Dim cmdReport2 As OleDbCommand
        Dim drReport2 As OleDbDataReader
        Dim flaga As Integer
        Dim ElencoFiltri As String = ""

        filtraGG = ""

        ' A bare " AND 1 " is true in Jet, so an unchecked filter keeps the WHERE clause valid
        ' without narrowing it.
        FiltroClienti = " AND 1 "
        If CheckBoxCli.Checked Then FiltroClienti = " AND IDCliente=" & ComboBoxIDCLi.Text

        FiltroBarcode = " AND 1 "
        ' OleDb binds ? placeholders by position, so the barcode placeholder must stay ahead of
        ' the description one here and in AggiungiParametri.
        If CheckBoxBarCode.Checked Then FiltroBarcode = " AND CodBar=?"

        FiltroDescrizione = " AND 1 "
        If CheckBoxDescrizione.Checked Then FiltroDescrizione = " AND Descrizione LIKE ?"

        FiltroDipendenti = " AND 1 "
        If CheckBoxDip.Checked Then FiltroDipendenti = " AND IDDipendente=" & ComboBoxIDDip.Text


        ' Concatenation order fixes the order of the ? marks: barcode first, then description.
        filtraGG = FiltroClienti & FiltroDipendenti & FiltroBarcode & FiltroDescrizione

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' Only the exact text "Amministratore" lifts the CH='S' restriction.
        If Principale.TextBox1.Text = "Amministratore" Then
            ElencoFiltri = "SELECT count(*) FROM StatCli WHERE DATA>=#" & data1 & "# AND DATA<=#" & _
            DataA & "#" & filtraGG
        Else
            ElencoFiltri = "SELECT count(*) FROM StatCli WHERE DATA>=#" & data1 & "# AND DATA<=#" & _
               DataA & "# AND CH='S'" & filtraGG
        End If

        ' The count query uses the same WHERE clause as the later select, so its result is both
        ' the number of grid rows to add and the number of reads to make.
        cmdReport = New OleDbCommand(ElencoFiltri, objConnection)
        AggiungiParametri(cmdReport)
        drReport = cmdReport.ExecuteReader()
        drReport.Read()
        flag = drReport.Item(0)
        drReport.Close()
        ' With zero matches nothing else runs, so the grid stays empty and the total boxes keep
        ' their previous values.
        If flag > 0 Then
            DataGridView1.Rows.Add(flag)
            If Principale.TextBox1.Text = "Amministratore" Then
                ElencoFiltri = "SELECT * FROM StatCli WHERE DATA>=#" & data1 & "# AND DATA<=#" & _
                DataA & "#" & filtraGG & " ORDER BY DATA DESC,ORA DESC,ID DESC"
            Else
                ElencoFiltri = "SELECT * FROM StatCli WHERE DATA>=#" & data1 & "# AND DATA<=#" & _
                DataA & "# AND CH='S'" & filtraGG & " ORDER BY DATA DESC,ORA DESC,ID DESC"
            End If
            cmdReport2 = New OleDbCommand(ElencoFiltri, objConnection)
            ' Each command needs its own parameter collection, so the values are added again for
            ' the select.
            AggiungiParametri(cmdReport2)
            drReport2 = cmdReport2.ExecuteReader()
            For flaga = 0 To flag - 1
                drReport2.Read()
                ' Rows whose column 8 is "N" are drawn in blue; all other rows keep the default
                ' colour.
                If drReport2.Item(8).ToString = "N" Then DataGridView1.Rows.Item(flaga).DefaultCellStyle.ForeColor = Color.Blue

                DataGridView1.Item(0, flaga).Value = drReport2.Item(0)
                DataGridView1.Item(1, flaga).Value = drReport2.Item(5) & " / " & drReport2.Item(6)
                DataGridView1.Item(2, flaga).Value = drReport2.Item(11)
                DataGridView1.Item(3, flaga).Value = drReport2.Item(3)
                DataGridView1.Item(4, flaga).Value = drReport2.Item(7)
                DataGridView1.Item(5, flaga).Value = Principale.ControlloDecimali(drReport2.Item(4))
                DataGridView1.Item(6, flaga).Value = drReport2.Item(9)
                ' Column 7 is field 4 × field 7 and column 8 is field 14 × field 7. Column 9 is
                ' their difference. For example, 2.5 × 4 = 10 and 3 × 4 = 12, so column 9 is 2
                ' (before ControlloDecimali is applied).
                DataGridView1.Item(7, flaga).Value = Principale.ControlloDecimali(drReport2.Item(4) * drReport2.Item(7))
                DataGridView1.Item(8, flaga).Value = Principale.ControlloDecimali(drReport2.Item(14) * drReport2.Item(7))
                DataGridView1.Item(9, flaga).Value = Principale.ControlloDecimali(DataGridView1.Item(8, flaga).Value - DataGridView1.Item(7, flaga).Value)


                ' Only these three exact strings add to a total. A row with any other payment
                ' value appears in the grid but in no total.
                Select Case drReport2.Item(9).ToString
                    Case "Contanti"
                        TOTcontanti += DataGridView1.Item(7, flaga).Value
                    Case "Assegni"
                        TOTAssegni += DataGridView1.Item(7, flaga).Value
                    Case "Carta"
                        TOTCarta += DataGridView1.Item(7, flaga).Value
                End Select


            Next
            drReport2.Close()

            TextBox2.Text = TOTcontanti
            TextBox3.Text = TOTAssegni
            TextBox4.Text = TOTCarta
            ' The grand total is the sum of the three payment totals, so unmatched payment types
            ' are left out of it too.
            TextBox1.Text = TOTcontanti + TOTAssegni + TOTCarta

        End If
    End Sub

    Private Sub AggiungiParametri(ByVal comando As OleDbCommand)
        If CheckBoxBarCode.Checked Then comando.Parameters.AddWithValue("@CodBar", TextBoxBarCode.Text)
        ' The text is wrapped in % so that LIKE matches it anywhere in the description. For
        ' example, "abc" becomes "%abc%".
        If CheckBoxDescrizione.Checked Then comando.Parameters.AddWithValue("@Descrizione", "%" & TextBoxDescrizione.Text & "%")
    End Sub

    Private Sub ComboBoxNomeCli_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxNomeCli.SelectedIndexChanged
        ' The name and ID combos are filled in step, so the same index picks the matching ID.
        ' cerca reads that ID from ComboBoxIDCLi.Text.
        ComboBoxIDCLi.SelectedIndex = ComboBoxNomeCli.SelectedIndex
    End Sub
    Private Sub SituazioneVendite_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Builds a string with day 01 and the picker's current month and year, which VB converts
        ' to a Date under the current culture.
        DateTimePicker1.Value = "01/" & DateTimePicker1.Value.Month & "/" & DateTimePicker1.Value.Year

        RiempoComboClienti()
        RiempoComboDipendenti()
    End Sub
    Private Sub RiempoComboClienti()
        Dim query
        ComboBoxNomeCli.Items.Clear()
        ComboBoxIDCLi.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim commanda As OleDbCommand
        Dim flag As Integer
        Dim dataReader As OleDbDataReader
        Dim dataReader1 As OleDbDataReader
        Dim i As Integer

        query = "SELECT count(*) FROM Anagrafica"
        commanda = New OleDbCommand(query, objConnection)
        dataReader = commanda.ExecuteReader()
        dataReader.Read()
        flag = dataReader.Item(0)

        dataReader.Close()
        ' If there are no rows, the name combo is disabled and both combos stay empty after the
        ' Clear calls.
        If flag > 0 Then
            ComboBoxNomeCli.Enabled = True
            query = "SELECT * FROM Anagrafica"
            commanda = New OleDbCommand(query, objConnection)
            dataReader1 = commanda.ExecuteReader()
            For i = 0 To flag - 1
                dataReader1.Read()
                ' Fields 2 and 3 are shown joined by a space if either is non-empty; when both are
                ' empty, field 1 is shown instead.
                If dataReader1.Item(2) <> "" Or dataReader1.Item(3) <> "" Then
                    ComboBoxNomeCli.Items.Add(dataReader1.Item(2) & " " & dataReader1.Item(3))
                Else
                    ComboBoxNomeCli.Items.Add(dataReader1.Item(1))
                End If
                ' Each ID is added at the same index as its display name, keeping the two lists
                ' parallel.
                ComboBoxIDCLi.Items.Add(dataReader1.Item(0))
            Next
            dataReader1.Close()
            ComboBoxNomeCli.SelectedIndex = ComboBoxNomeCli.SelectionStart
            ComboBoxIDCLi.SelectedIndex = ComboBoxIDCLi.SelectionStart
        Else
            ComboBoxNomeCli.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' Fills the employee combos from Dipendenti following the same count, read and display rules
    ''' as RiempoComboClienti.
    ''' </summary>
    Private Sub RiempoComboDipendenti()
        Dim query
        ComboBoxNomeDip.Items.Clear()
        ComboBoxIDDip.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim commanda As OleDbCommand
        Dim flag As Integer
        Dim dataReader As OleDbDataReader
        Dim dataReader1 As OleDbDataReader
        Dim i As Integer

        query = "SELECT count(*) FROM Dipendenti"
        commanda = New OleDbCommand(query, objConnection)
        dataReader = commanda.ExecuteReader()
        dataReader.Read()
        flag = dataReader.Item(0)

        dataReader.Close()
        If flag > 0 Then
            ComboBoxNomeDip.Enabled = True
            query = "SELECT * FROM Dipendenti"
            commanda = New OleDbCommand(query, objConnection)
            dataReader1 = commanda.ExecuteReader()
            For i = 0 To flag - 1
                dataReader1.Read()
                If dataReader1.Item(2) <> "" Or dataReader1.Item(3) <> "" Then
                    ComboBoxNomeDip.Items.Add(dataReader1.Item(2) & " " & dataReader1.Item(3))
                Else
                    ComboBoxNomeDip.Items.Add(dataReader1.Item(1))
                End If
                ComboBoxIDDip.Items.Add(dataReader1.Item(0))
            Next
            dataReader1.Close()
            ComboBoxNomeDip.SelectedIndex = ComboBoxNomeDip.SelectionStart
            ComboBoxIDDip.SelectedIndex = ComboBoxIDDip.SelectionStart
        Else
            ComboBoxNomeDip.Enabled = False
        End If

    End Sub

    Private Sub ComboBoxNomeDip_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxNomeDip.SelectedIndexChanged
        ' Keeps ComboBoxIDDip on the same index as the chosen name, because the employee filter in
        ' cerca reads ComboBoxIDDip.Text.
        ComboBoxIDDip.SelectedIndex = ComboBoxNomeDip.SelectedIndex
    End Sub
End Class
