' Builds stock and sales summaries from MySQL tables into the form's grids. SituazioneMerce4
' groups Table20 by distinct CampoA10, optionally filtered on CampoA11 through ComboBox1, and
' writes per-group sums to DataGridView5. SituazioneMerce5 lists the items of the ComboBox2
' category in DataGridView3, with loaded quantities, stock from CalcolaGiacenza, warehouse names
' cached in NomeMagazzino and euro totals in TextBox4 to TextBox6. The combo, radio, checkbox and
' date-picker handlers rerun it. The shared connections objConnection, bis, tris, quod and cin are
' opened and closed here so that a reader can stay open on one connection while nested queries run
' on another.
Imports MySql.Data.MySqlClient
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports System.Web

Partial Public Class zMarketing
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' CheckBox1 turns on the DateTimePicker1 to DateTimePicker2 date range, and RadioButton1 or
    ''' RadioButton2 picks the source of sold quantities in SituazioneMerce5. DataGridView5 receives
    ''' the output of SituazioneMerce4.
    ''' </summary>
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents DateTimePicker2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents DataGridView5 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Warehouse names are indexed by the CampoN2 id. SituazioneMerce5 fills the array only when
    ''' more than one distinct CampoN2 exists. Until then a lookup throws, and the caller falls back
    ''' to the raw id.
    ''' </summary>
    Dim NomeMagazzino() As String

    ''' <summary>
    ''' Fills DataGridView5 with one row per distinct CampoA10 value. Each row holds the filter
    ''' text, the group value, the summed quantity, the summed CampoV1 amount and the CampoV2 minus
    ''' CampoV1 margin. The group list is read on objConnectionquod while the per-group sums run on
    ''' objConnectiontris, because one connection cannot serve two open readers at once.
    ''' </summary>
    Private Sub SituazioneMerce4()

        Dim TotPzVen As Integer = 0
        Dim TotImpVen As Double = 0.0
        Dim Tot1 As Double = 0.0
        Dim query As Object
        Dim command As MySqlCommand
        Dim reader As MySqlDataReader

        Dim temp2 As Integer
        DataGridView5.Rows.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        If objConnectionbis.State = ConnectionState.Closed Then
            objConnectionbis.Open()
        End If
        If objConnectiontris.State = ConnectionState.Closed Then
            objConnectiontris.Open()
        End If
        If objConnectionquod.State = ConnectionState.Closed Then
            objConnectionquod.Open()
        End If
        If objConnectioncin.State = ConnectionState.Closed Then
            objConnectioncin.Open()
        End If

        query = "SELECT Count(*) FROM Table20"
        command = New MySqlCommand(query, objConnection)
        reader = command.ExecuteReader
        reader.Read()
        Dim temp As Integer = reader(0)
        reader.Close()

        ' A Count(*) over a DISTINCT subquery also counts a NULL group, so this is zero only when
        ' Table20 is empty.
        query = "SELECT Count(*) FROM (SELECT Distinct(CampoA11) FROM Table20) as T1"
        command = New MySqlCommand(query, objConnectionbis)
        reader = command.ExecuteReader
        reader.Read()
        Dim temp05 As Integer = reader(0)
        reader.Close()
        If temp05 > 0 Then
            Dim Trov As String = ComboBox1.Text
            ' "*Tutti*" in ComboBox1 means no CampoA11 filter.
            If Trov = "*Tutti*" Then
                query = "SELECT Count(*) FROM (SELECT Distinct(CampoA10) FROM Table20) as T1"
            Else
                query = "SELECT Count(*) FROM (SELECT Distinct(CampoA10) FROM Table20 WHERE CampoA11=@trov) as T1"
            End If
            Dim command2 As New MySqlCommand(query, objConnection)
            ' The parameter is added in both branches. When the query text has no @trov
            ' placeholder, it is simply not used.
            command2.Parameters.AddWithValue("@trov", Trov)
            Dim reader2 As MySqlDataReader = command2.ExecuteReader
            reader2.Read()
            Dim temp1 As Integer = reader2(0)
            reader2.Close()
            If temp1 > 0 Then

                If Trov = "*Tutti*" Then
                    query = "SELECT CampoA10 FROM (SELECT Distinct(CampoA10) FROM Table20 ORDER BY CampoA10) as T1"
                Else
                    query = "SELECT CampoA10 FROM (SELECT Distinct(CampoA10) FROM Table20 WHERE CampoA11=@trov) as T1 ORDER BY CampoA10"
                End If
                Dim command03 As New MySqlCommand(query, objConnectionquod)
                command03.Parameters.AddWithValue("@trov", Trov)
                Dim reader03 As MySqlDataReader = command03.ExecuteReader

                ' The loop runs as many times as the count query returned, so the count and the
                ' list queries must select the same distinct set.
                For i As Integer = 0 To temp1 - 1
                    reader03.Read()
                    If Trov = "*Tutti*" Then
                        ' The <=> operator is MySQL's NULL-safe equality. A NULL CampoA10 group
                        ' therefore still matches its NULL rows instead of summing nothing.
                        query = "SELECT SUM(CampoV1*CampoN1),SUM(CampoV2*CampoN1),SUM(CampoN1) FROM Table20 WHERE CampoA10<=>@campo"
                    Else
                        query = "SELECT SUM(CampoV1*CampoN1),SUM(CampoV2*CampoN1),SUM(CampoN1) FROM Table20 WHERE CampoA11=@trov AND CampoA10<=>@campo"
                    End If
                    Dim command02 As New MySqlCommand(query, objConnectiontris)
                    command02.Parameters.AddWithValue("@trov", Trov)
                    command02.Parameters.AddWithValue("@campo", reader03(0))
                    Dim reader02 As MySqlDataReader = command02.ExecuteReader
                    reader02.Read()

                    ' temp2 starts at 0 and advances once per group, so it is both the new row's
                    ' index and the value shown in column 0.
                    DataGridView5.Rows.Add(1)
                    DataGridView5.Item(0, temp2).Value = temp2
                    DataGridView5.Item(1, temp2).Value = Trov

                    If DataGridView5.Item(1, temp2).Value.ToString.TrimEnd(" ") = "" Then
                        DataGridView5.Item(1, temp2).Value = "Indefinito"
                    End If
                    DataGridView5.Item(2, temp2).Value = reader03(0).ToString
                    If DataGridView5.Item(2, temp2).Value.ToString.TrimEnd(" ") = "" Then
                        DataGridView5.Item(2, temp2).Value = "Indefinita"
                    End If

                    Try
                        ' SUM returns NULL when no non-null values are found. Math.Round then
                        ' fails on DBNull, and the catch shows 0.
                        DataGridView5.Item(3, temp2).Value = Math.Round(reader02(2), 2)
                    Catch ex As Exception
                        DataGridView5.Item(3, temp2).Value = 0
                    End Try
                    TotPzVen += DataGridView5.Item(3, temp2).Value
                    Try
                        DataGridView5.Item(4, temp2).Value = Math.Round(reader02(0), 2)
                        ' The comma check assumes a culture whose decimal separator is a comma. A
                        ' whole value such as 1500 becomes the text "1500,00", which then converts
                        ' back to 1500 when it is added to the running total.
                        If Not DataGridView5.Item(4, temp2).Value.ToString.Contains(",") Then
                            DataGridView5.Item(4, temp2).Value &= ",00"
                        Else
                            If DataGridView5.Item(4, temp2).Value.ToString(DataGridView5.Item(4, temp2).Value.ToString.Length - 2) = "," Then
                                DataGridView5.Item(4, temp2).Value &= "0"
                            End If
                        End If
                        Tot1 += DataGridView5.Item(4, temp2).Value
                    Catch ex As Exception
                        DataGridView5.Item(4, temp2).Value = 0
                    End Try
                    Try
                        ' Column 5 is SUM(CampoV2*CampoN1) minus SUM(CampoV1*CampoN1). For
                        ' example, V1=2, V2=3 and N1=10 give 30 minus 20, shown as "10,00".
                        DataGridView5.Item(5, temp2).Value = Math.Round(reader02(1) - reader02(0), 2)
                        If Not DataGridView5.Item(5, temp2).Value.ToString.Contains(",") Then
                            DataGridView5.Item(5, temp2).Value &= ",00"
                        Else
                            If DataGridView5.Item(5, temp2).Value.ToString(DataGridView5.Item(5, temp2).Value.ToString.Length - 2) = "," Then
                                DataGridView5.Item(5, temp2).Value &= "0"
                            End If
                        End If
                        TotImpVen += DataGridView5.Item(5, temp2).Value
                    Catch ex As Exception
                        DataGridView5.Item(5, temp2).Value = 0
                    End Try
                    temp2 += 1
                    ' The reader must close before the next iteration runs another command on
                    ' objConnectiontris.
                    reader02.Close()
                Next
                reader03.Close()
            End If
        End If

        ' Only the secondary connections are closed here. objConnection stays open for later
        ' callers.
        If objConnectionbis.State = ConnectionState.Open Then
            objConnectionbis.Close()
        End If
        If objConnectiontris.State = ConnectionState.Open Then
            objConnectiontris.Close()
        End If
        If objConnectionquod.State = ConnectionState.Open Then
            objConnectionquod.Close()
        End If
        If objConnectioncin.State = ConnectionState.Open Then
            objConnectioncin.Close()
        End If


    End Sub

    ''' <summary>
    ''' Swallowing every key stops typing, so ComboBox2 changes only through list selection, which
    ''' triggers SituazioneMerce5.
    ''' </summary>
    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        SituazioneMerce5()
    End Sub

    ''' <summary>
    ''' Rebuilds DataGridView3 for the category in ComboBox2. For each item it reads the loaded
    ''' quantity (CARICO), the sold quantity (from StatCli or from SCARICO movements), the stock and
    ''' the warehouse name. It adds the CampoV1 and CampoV2 totals and writes them to the text
    ''' boxes. objConnectiontris holds the item reader for the whole loop, objConnectionbis runs the
    ''' per-item sums, and objConnection serves CalcolaGiacenza.
    ''' </summary>
    Private Sub SituazioneMerce5()

        Dim TotPzAcq As Integer = 0
        Dim Tot As Double = 0.0
        Dim Tot1 As Double = 0.0
        Dim query As Object
        Dim command As MySqlCommand
        Dim reader As MySqlDataReader

        Dim temp2 As Integer
        DataGridView3.Rows.Clear()

        ' Closing and reopening objConnection gives the method a freshly opened connection and
        ' ends any reader left open on it.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        If objConnectiontris.State = ConnectionState.Closed Then
            objConnectiontris.Open()
        End If

        query = "SELECT Count(*) FROM Table20"
        command = New MySqlCommand(query, objConnectiontris)
        reader = command.ExecuteReader
        reader.Read()
        Dim temp As Integer = reader(0)
        reader.Close()

        If temp > 0 Then
            query = "SELECT Count(*) FROM (SELECT Distinct CampoN2 FROM Table20) as T1"
            command = New MySqlCommand(query, objConnection)
            reader = command.ExecuteReader
            reader.Read()
            Dim temp6 As Integer = reader(0)
            reader.Close()
            ' The warehouse column appears only when the items span more than one distinct CampoN2
            ' value.
            If temp6 > 1 Then

                query = "SELECT CampoN2 FROM (SELECT Distinct CampoN2 FROM Table20) as T1"
                Dim command8 As New MySqlCommand(query, objConnection)
                Dim reader8 As MySqlDataReader = command8.ExecuteReader

                If objConnectionbis.State = ConnectionState.Closed Then
                    objConnectionbis.Open()
                End If
                ' Names are stored at the CampoN2 value itself, growing the array when needed.
                ReDim NomeMagazzino(temp6)
                ' For example, ids 1, 4 and 7 give temp6=3 and an array spanning 0..3. Id 4 then
                ' extends it to 0..4, and id 7 to 0..7.
                For px As Integer = 1 To temp6
                    reader8.Read()
                    query = "SELECT NOME FROM Magazzino WHERE ID=" & reader8(0)
                    Dim command21 As New MySqlCommand(query, objConnectionbis)
                    Dim reader21 As MySqlDataReader = command21.ExecuteReader
                    reader21.Read()
                    Dim idMag As Integer = reader8(0)
                    If NomeMagazzino.Length <= idMag Then ReDim Preserve NomeMagazzino(idMag)
                    NomeMagazzino(idMag) = reader21(0)
                    reader21.Close()
                Next
                reader8.Close()
                If objConnectionbis.State = ConnectionState.Open Then
                    objConnectionbis.Close()
                End If
                DataGridView3.Columns(5).Visible = True
                DataGridView3.Columns(5).Visible = True

            Else
                DataGridView3.Columns(5).Visible = False
            End If
        Else
            DataGridView3.Columns(5).Visible = False
        End If

        ' This count sets how many times the loop below reads reader01, so both queries use the
        ' same CAMPOA6 filter.
        query = "SELECT Count(*) FROM Table20 WHERE CAMPOA6=@categoria"
        command = New MySqlCommand(query, objConnection)
        command.Parameters.AddWithValue("@categoria", ComboBox2.Text)
        reader = command.ExecuteReader
        reader.Read()
        Dim temp1 As Integer = reader(0)
        reader.Close()

        If temp1 > 0 Then

            ' reader01 stays open on objConnectiontris until the loop ends, so no other command
            ' may use that connection meanwhile.
            query = "SELECT CODICE,CampoA1,CampoA3,CampoN1,CampoV1,CampoV2,CampoN2 FROM Table20 WHERE CAMPOA6=@categoria ORDER BY CampoA6"
            Dim command01 As New MySqlCommand(query, objConnectiontris)
            command01.Parameters.AddWithValue("@categoria", ComboBox2.Text)
            Dim reader01 As MySqlDataReader = command01.ExecuteReader

            For i As Integer = 0 To temp1 - 1
                reader01.Read()
                ' objConnectionbis is closed at the end of each iteration, so it is reopened here
                ' every time.
                If objConnectionbis.State = ConnectionState.Closed Then
                    objConnectionbis.Open()
                End If

                ' With CheckBox1 checked, only movements dated within the two pickers count, both
                ' ends included, using dates formatted by Principale.DataMySql.
                If CheckBox1.Checked Then
                    query = "SELECT SUM(Quantita) FROM Movimenti WHERE Merce=" & reader01(0) & " AND Tipologia='CARICO' AND (Data>='" & Principale.DataMySql(DateTimePicker1.Value, "D") & "' AND DATA<='" & Principale.DataMySql(DateTimePicker2.Value, "D") & "')"
                Else
                    query = "SELECT SUM(Quantita) FROM Movimenti WHERE Merce=" & reader01(0) & " AND Tipologia='CARICO'"
                End If
                Dim command3 As New MySqlCommand(query, objConnectionbis)
                Dim reader3 As MySqlDataReader = command3.ExecuteReader
                reader3.Read()
                Dim tempcar As Integer
                ' SUM over no matching rows yields NULL. The conversion to Integer then throws,
                ' and the catch turns it into 0.
                Try
                    tempcar = reader3(0)
                Catch ex As Exception
                    tempcar = 0
                End Try
                reader3.Close()

                ' If neither radio button is checked, the query still holds the CARICO text built
                ' above, so temppzv equals tempcar.
                If RadioButton1.Checked Then
                    If CheckBox1.Checked Then
                        query = "SELECT SUM(Qta) FROM StatCli WHERE IDMerce=" & reader01(0) & " AND (Data>='" & Principale.DataMySql(DateTimePicker1.Value, "D") & "' AND DATA<='" & Principale.DataMySql(DateTimePicker2.Value, "D") & "')"
                    Else
                        query = "SELECT SUM(Qta) FROM StatCli WHERE IDMerce=" & reader01(0) & ""
                    End If
                End If
                If RadioButton2.Checked Then
                    If CheckBox1.Checked Then
                        query = "SELECT SUM(Quantita) FROM Movimenti WHERE Merce=" & reader01(0) & " AND Tipologia='SCARICO' AND (Data>='" & Principale.DataMySql(DateTimePicker1.Value, "D") & "' AND DATA<='" & Principale.DataMySql(DateTimePicker2.Value, "D") & "')"
                    Else
                        query = "SELECT SUM(Quantita) FROM Movimenti WHERE Merce=" & reader01(0) & " AND Tipologia='SCARICO'"
                    End If
                End If
                command3 = New MySqlCommand(query, objConnectionbis)
                Dim reader04 As MySqlDataReader = command3.ExecuteReader
                reader04.Read()
                Dim temppzv As Integer
                Try
                    temppzv = reader04(0)
                Catch ex As Exception
                    temppzv = 0
                End Try
                reader04.Close()
                If objConnectionbis.State = ConnectionState.Open Then
                    objConnectionbis.Close()
                End If

                ' The grid was cleared at the start, so the new row's index equals i.
                DataGridView3.Rows.Add(1)

                DataGridView3.Item(0, i).Value = reader01(0)
                DataGridView3.Item(1, i).Value = reader01(1)
                DataGridView3.Item(2, i).Value = reader01(2)
                DataGridView3.Item(3, i).Value = tempcar
                ' Column 4 is the stock. With the date filter, CalcolaGiacenza recomputes it over
                ' the range. Otherwise the stored CampoN1 is shown. TotPzAcq adds up this column.
                If CheckBox1.Checked Then
                    DataGridView3.Item(4, i).Value = CalcolaGiacenza(DataGridView3.Item(0, i).Value)
                Else
                    DataGridView3.Item(4, i).Value = reader01(3)
                End If
                TotPzAcq += DataGridView3.Item(4, i).Value
                ' A missing cache or an out-of-range id falls back to showing the raw CampoN2
                ' value.
                Try
                    DataGridView3.Item(5, i).Value = NomeMagazzino(reader01(6))
                Catch ex As Exception
                    DataGridView3.Item(5, i).Value = reader01(6)
                End Try
                DataGridView3.Item(6, i).Value = temppzv
                ' The / operator yields a Double. For example, 30 sold out of 120 loaded shows "25
                ' %". A zero load gives Infinity or NaN text rather than an exception.
                DataGridView3.Item(7, i).Value = (((temppzv / tempcar) * 100) & " %")
                ' Columns 8 and 9 show the raw CampoV1 and CampoV2 per item, not multiplied by
                ' quantity, and the totals add them the same way.
                DataGridView3.Item(8, i).Value = reader01(4)
                Tot = Tot + reader01(4)
                DataGridView3.Item(9, i).Value = reader01(5)
                Tot1 = Tot1 + reader01(5)

            Next
            reader01.Close()
            TextBox4.Text = TotPzAcq
            TextBox5.Text = "€ " & Tot
            TextBox6.Text = "€ " & Tot1
        End If

    End Sub

    ''' <summary>
    ''' Returns the loaded quantity minus the unloaded quantity for one item within the date range.
    ''' For example, loads of 50 and 20 against an unload of 30 give 40. It returns 0 when TextBox1
    ''' and TextBox2 are both empty or when the item is not in Merce. It runs its queries on
    ''' objConnection, which must already be open, as SituazioneMerce5 ensures.
    ''' </summary>
    Public Function CalcolaGiacenza(ByVal IDMerce As Integer)
        If TextBox1.Text <> "" Or TextBox2.Text <> "" Then
            Dim temp As Integer
            Dim query As String
            Dim datadal As String = DateTimePicker1.Value.Month & "/" & DateTimePicker1.Value.Day & "/" & DateTimePicker1.Value.Year
            Dim dataal As String = DateTimePicker2.Value.Month & "/" & DateTimePicker2.Value.Day & "/" & DateTimePicker2.Value.Year
            ' These lines replace the month/day/year strings built just above with the format from
            ' Principale.DataMySql, which the queries then compare inclusively.
            datadal = Principale.DataMySql(DateTimePicker1.Value, "D")
            dataal = Principale.DataMySql(DateTimePicker2.Value, "D")


            query = "SELECT count(*) FROM Merce WHERE ID=" & IDMerce & ""
            Dim command As New MySqlCommand(query, objConnection)
            Dim reader As MySqlDataReader = command.ExecuteReader
            reader.Read()
            temp = reader(0)
            reader.Close()
            If temp < 1 Then
                Return 0
            End If

            ' Counting first avoids reading a NULL SUM into a Double when the item has no CARICO
            ' movements in the range. The SCARICO step below works the same way.
            query = "SELECT count(*) FROM Movimenti WHERE Merce=" & IDMerce & " and data>='" & datadal & "' and Data<='" & dataal & "' and Tipologia='CARICO'"
            Dim command1 As New MySqlCommand(query, objConnection)
            Dim reader1 As MySqlDataReader = command1.ExecuteReader
            reader1.Read()
            temp = reader1(0)
            reader1.Close()
            Dim carichi As Double = 0
            If temp > 0 Then
                query = "SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & IDMerce & " and data>='" & datadal & "' and DAta<='" & dataal & "' and Tipologia='CARICO'"
                Dim command2 As New MySqlCommand(query, objConnection)
                Dim reader2 As MySqlDataReader = command2.ExecuteReader
                reader2.Read()
                carichi = reader2(0)
                reader2.Close()
            End If


            query = "SELECT count(*) FROM Movimenti WHERE Merce=" & IDMerce & " and data>='" & datadal & "' and DAta<='" & dataal & "' and Tipologia='SCARICO'"
            Dim command3 As New MySqlCommand(query, objConnection)
            Dim reader3 As MySqlDataReader = command3.ExecuteReader
            reader3.Read()
            temp = reader3(0)
            reader3.Close()
            Dim scarichi As Double = 0
            If temp > 0 Then
                query = "SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & IDMerce & " and data>='" & datadal & "' and DAta<='" & dataal & "' and Tipologia='SCARICO'"
                Dim command2 As New MySqlCommand(query, objConnection)
                Dim reader2 As MySqlDataReader = command2.ExecuteReader
                reader2.Read()
                scarichi = reader2(0)
                reader2.Close()
            End If

            Return carichi - scarichi

        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' CheckedChanged fires both when RadioButton1 becomes checked and when it becomes unchecked.
    ''' When the two buttons share a group, switching either way refreshes the grid through this
    ''' handler.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        SituazioneMerce5()
    End Sub

    ''' <summary>
    ''' A date change refreshes the grid only while the range filter is active, since otherwise the
    ''' dates do not affect the result.
    ''' </summary>
    Private Sub DateTimePicker1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged
        If CheckBox1.Checked Then
            SituazioneMerce5()
        End If
    End Sub

    Private Sub DateTimePicker2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker2.ValueChanged
        If CheckBox1.Checked Then
            SituazioneMerce5()
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        SituazioneMerce5()
    End Sub

    ''' <summary>
    ''' Opens zModMerce as an MDI child of Principale and passes it the column 1 value (CampoA1) of
    ''' the current DataGridView3 row.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        zModMerce.MdiParent = Principale
        zModMerce.Show()
        zModMerce.TextBox1.Text = DataGridView3.Item(1, DataGridView3.CurrentRow.Index).Value
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        SituazioneFornitori()
    End Sub

    ''' <summary>
    ''' Clears DataGridView6 first, then calls PreparaGriglia before RiempiGriglia, in that order.
    ''' </summary>
    Private Sub SituazioneFornitori()
        DataGridView6.Rows.Clear()
        Call PreparaGriglia()
        Call RiempiGriglia()
    End Sub

End Class
