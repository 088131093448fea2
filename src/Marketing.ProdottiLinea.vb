' Builds stock and sales summaries for a marketing form by querying an OleDb database over the
' shared connection, which is opened on demand, and filling grids row by row. SituazioneMerce4
' groups Table20 by CampoA10, optionally limited to the CampoA11 value chosen in ComboBox1, and
' shows quantity, purchase value and margin per group in DataGridView5. SituazioneMerce5 lists the
' Table20 items whose CampoA6 matches ComboBox2 and pairs each with its load total and either
' StatCli or unload totals. The combo box, RadioButton1 and CheckBox1 rerun it, and the date
' pickers rerun it while CheckBox1 is checked. When CheckBox1 is checked, the date pickers bound
' every movement query and CalcolaGiacenza supplies the stock column. NomeMagazzino carries
' warehouse names from the lookup phase into the grid fill.
Imports System.Data.OleDb
Partial Public Class Marketing
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled by SituazioneMerce4. Its rows are cleared at the start of each run, so the index of
    ''' each newly added row equals the running counter Contatore4.
    ''' </summary>
    Friend WithEvents DataGridView5 As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' RadioButton1, CheckBox1 and DateTimePicker2 are bound by Handles clauses below that rebuild
    ''' DataGridView3. RadioButton2 and CheckBox1 are also read there to choose queries.
    ''' </summary>
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents DateTimePicker2 As System.Windows.Forms.DateTimePicker

    ''' <summary>
    ''' Warehouse names stored at the index given by the numeric CampoN2/Magazzino ID, not by
    ''' position. SituazioneMerce5 refills it only when Table20 has more than one distinct CampoN2.
    ''' Otherwise it keeps what an earlier run left, or stays Nothing.
    ''' </summary>
    Dim NomeMagazzino() As String

    ''' <summary>
    ''' Runs a count query before each list query, then reads exactly that many rows from the list.
    ''' The count and list queries must therefore use the same filter.
    ''' </summary>
    Private Sub SituazioneMerce4()
        DataGridView5.Rows.Clear()

        ' Opening only when closed lets every method here share objConnection without failing on
        ' an already open connection.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim Contatore4 As Integer = 0
        Dim ContatoreRiga4 As Integer = 0
        Dim totale4 As Double = 0
        Dim Acquistato3 As Double = 0

        Dim Comando As OleDbCommand
        Dim Query As Object
        Dim Righe, Dettagli As OleDbDataReader

        Query = "SELECT Count(*) FROM Table20"
        Comando = New OleDbCommand(Query, objConnection)
        Dettagli = Comando.ExecuteReader()
        Dettagli.Read()

        Dim Controllo As Integer = Dettagli(0)
        Dettagli.Close()

        ' No distinct CampoA11 values means an empty Table20, so the grid is left empty.
        Query = "SELECT Count(*) FROM (SELECT Distinct(CampoA11) FROM Table20)"
        Comando = New OleDbCommand(Query, objConnection)
        Dettagli = Comando.ExecuteReader()
        Dettagli.Read()

        Dim Contatore5 As Integer = Dettagli(0)
        Dettagli.Close()

        If Contatore5 > 0 Then
            Dim Corsia As String = ComboBox1.Text
            ' "*Tutti*" in ComboBox1 means no CampoA11 filter.
            If Corsia = "*Tutti*" Then
                Query = "SELECT Count(*) FROM (SELECT Distinct(CampoA10) FROM Table20)"
            Else
                ' Doubling single quotes keeps a value such as O'Neil inside the SQL string
                ' literal.
                Query = "SELECT Count(*) FROM (SELECT Distinct(CampoA10) FROM Table20 WHERE CampoA11='" & Corsia.Replace("'", "''") & "')"
            End If

            Comando = New OleDbCommand(Query, objConnection)
            Righe = Comando.ExecuteReader()
            Righe.Read()

            Dim Contatore2 As Integer = Righe(0)
            Righe.Close()
            If Contatore2 > 0 Then
                If Corsia = "*Tutti*" Then
                    Query = "SELECT CampoA10 FROM (SELECT Distinct(CampoA10) FROM Table20 ORDER BY CampoA10)"
                Else
                    Query = "SELECT CampoA10 FROM (SELECT Distinct(CampoA10) FROM Table20 WHERE CampoA11='" & Corsia.Replace("'", "''") & "') ORDER BY CampoA10"
                End If
                Dim Comando1 As OleDbCommand = New OleDbCommand(Query, objConnection)
                Dim Righe1 As OleDbDataReader = Comando1.ExecuteReader
                ' Each pass reads one CampoA10 group and runs a separate aggregate query for it.
                For Contatore = 0 To Contatore2 - 1
                    Righe1.Read()

                    If Corsia = "*Tutti*" Then
                        ' The three sums are purchase value (CampoV1 times quantity), sale value
                        ' (CampoV2 times quantity) and total quantity CampoN1.
                        Query = "SELECT SUM(CampoV1*CampoN1),SUM(CampoV2*CampoN1),SUM(CampoN1) FROM Table20 WHERE CampoA10='" & Righe1(0).ToString.Replace("'", "''") & "'"
                    Else
                        Query = "SELECT SUM(CampoV1*CampoN1),SUM(CampoV2*CampoN1),SUM(CampoN1) FROM Table20 WHERE CampoA11='" & Corsia.Replace("'", "''") & "' AND CampoA10='" & Righe1(0).ToString.Replace("'", "''") & "'"
                    End If
                    Dim Comando1X As OleDbCommand = New OleDbCommand(Query, objConnection)
                    Dim Righe1X As OleDbDataReader = Comando1X.ExecuteReader

                    Righe1X.Read()

                    DataGridView5.Rows.Add(1)
                    DataGridView5.Item(0, Contatore4).Value = Contatore4
                    ' Column 1 shows the combo text itself, so unfiltered runs display "*Tutti*".
                    ' Blank text is replaced by "Indefinito".
                    DataGridView5.Item(1, Contatore4).Value = Corsia

                    If DataGridView5.Item(1, Contatore4).Value.ToString.TrimEnd(" "c) = "" Then
                        DataGridView5.Item(1, Contatore4).Value = "Indefinito"
                    End If

                    DataGridView5.Item(2, Contatore4).Value = Righe1(0).ToString

                    If DataGridView5.Item(2, Contatore4).Value.ToString.TrimEnd(" "c) = "" Then
                        DataGridView5.Item(2, Contatore4).Value = "Indefinita"
                    End If

                    ' SUM yields DBNull when the group has no non-null values. Math.Round then
                    ' throws, and the catch writes 0 instead.
                    Try
                        DataGridView5.Item(3, Contatore4).Value = Math.Round(Righe1X(2), 2)
                    Catch ex As Exception
                        DataGridView5.Item(3, Contatore4).Value = 0
                    End Try

                    ContatoreRiga4 = ContatoreRiga4 + DataGridView5.Item(3, Contatore4).Value

                    Try
                        DataGridView5.Item(4, Contatore4).Value = Math.Round(Righe1X(0), 2)
                        ' Pads the value to two decimals with a comma separator: text containing
                        ' "," whose second-to-last character is "," gets a "0" appended, and text
                        ' with no "," gets ",00". Example: 12.5 shown as "12,5" becomes "12,50",
                        ' and 12 becomes "12,00".
                        If DataGridView5.Item(4, Contatore4).Value.ToString.Contains(",") = True Then
                            If DataGridView5.Item(4, Contatore4).Value.ToString(DataGridView5.Item(4, Contatore4).Value.ToString.Length - 2) = "," Then
                                DataGridView5.Item(4, Contatore4).Value = DataGridView5.Item(4, Contatore4).Value & "0"
                            End If
                        Else
                            DataGridView5.Item(4, Contatore4).Value = DataGridView5.Item(4, Contatore4).Value & ",00"
                        End If

                        ' Adds the padded text, converted back to a number, to the running
                        ' purchase total.
                        Acquistato3 = Acquistato3 + DataGridView5.Item(4, Contatore4).Value
                    Catch ex As Exception
                        DataGridView5.Item(4, Contatore4).Value = 0
                    End Try

                    Try
                        ' Margin is sale value minus purchase value. For example, 150 − 100 gives
                        ' 50, shown as "50,00".
                        DataGridView5.Item(5, Contatore4).Value = Math.Round(Righe1X(1) - Righe1X(0), 2)
                        If DataGridView5.Item(5, Contatore4).Value.ToString.Contains(",") = True Then
                            If DataGridView5.Item(5, Contatore4).Value.ToString(DataGridView5.Item(5, Contatore4).Value.ToString.Length - 2) = "," Then
                                DataGridView5.Item(5, Contatore4).Value = DataGridView5.Item(5, Contatore4).Value & "0"
                            End If
                        Else
                            DataGridView5.Item(5, Contatore4).Value = DataGridView5.Item(5, Contatore4).Value & ",00"
                        End If
                        totale4 = totale4 + DataGridView5.Item(5, Contatore4).Value
                    Catch ex As Exception
                        DataGridView5.Item(5, Contatore4).Value = 0
                    End Try

                    Contatore4 = Contatore4 + 1

                    ' The per-group reader is closed before the next iteration opens another one
                    ' on the same connection.
                    Righe1X.Close()
                Next
                Righe1.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Swallowing every keystroke stops typing in ComboBox2, so its text only changes by picking an
    ''' item.
    ''' </summary>
    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        SituazioneMerce5()
    End Sub
    ''' <summary>
    ''' Works in two phases. The first loads warehouse names into NomeMagazzino and decides whether
    ''' column 5 is shown. The second adds one DataGridView3 row per Table20 item whose CampoA6
    ''' equals ComboBox2, then writes the column totals to TextBox4–6.
    ''' </summary>
    Private Sub SituazioneMerce5()
        DataGridView3.Rows.Clear()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim ContatoreRiga As Integer = 0
        Dim Contatore As Integer = 0
        Dim Totale As Integer = 0
        Dim Totale1 As Integer = 0
        Dim Totale2 As Double = 0
        Dim Totale3 As Double = 0

        Dim Comando As OleDbCommand
        Dim Query As Object
        Dim Righe, Dettagli As OleDbDataReader

        Query = "SELECT Count(*) FROM Table20"
        Comando = New OleDbCommand(Query, objConnection)
        Dettagli = Comando.ExecuteReader()
        Dettagli.Read()

        Dim Controllo As Integer = Dettagli(0)
        Dettagli.Close()

        If Controllo > 0 Then

            Query = "SELECT Count(*) FROM (SELECT Distinct CampoN2 FROM Table20)"
            Comando = New OleDbCommand(Query, objConnection)
            Dettagli = Comando.ExecuteReader()
            Dettagli.Read()

            Dim Contatore2 As Integer = Dettagli(0)
            Dettagli.Close()

            ' The warehouse column is shown only when items sit in more than one distinct CampoN2.
            ' A single warehouse leaves the column hidden.
            If Contatore2 > 1 Then
                Query = "SELECT CampoN2 FROM (SELECT Distinct CampoN2 FROM Table20)"
                Dim Comando1 As OleDbCommand = New OleDbCommand(Query, objConnection)
                Dim Righe1 As OleDbDataReader = Comando1.ExecuteReader
                ' Sized from the count, giving Contatore2 + 1 slots (indexes 0 to Contatore2). IDs
                ' larger than that are handled by the growth below.
                ReDim NomeMagazzino(Contatore2)
                For ContatoreX = 1 To Contatore2
                    Righe1.Read()

                    Query = "SELECT NOME FROM Magazzino WHERE ID=" & Righe1(0)
                    Dim Comando1X As OleDbCommand = New OleDbCommand(Query, objConnection)
                    Dim Righe1X As OleDbDataReader = Comando1X.ExecuteReader

                    Righe1X.Read()
                    ' Grows the array to fit IDs beyond its length. For example, IDs 1 and 7 with
                    ' a count of 2 start at 3 slots, and ID 7 expands it to 8 while keeping
                    ' existing names.
                    If NomeMagazzino.Length <= CInt(Righe1(0)) Then ReDim Preserve NomeMagazzino(CInt(Righe1(0)))
                    NomeMagazzino(CInt(Righe1(0))) = Righe1X(0)
                    Righe1X.Close()
                Next
                Righe1.Close()

                DataGridView3.Columns(5).Visible = True
                DataGridView3.Columns(5).Visible = True
            Else
                DataGridView3.Columns(5).Visible = False
            End If
        Else
            DataGridView3.Columns(5).Visible = False
        End If

        Query = "SELECT Count(*) FROM Table20 WHERE CAMPOA6='" & ComboBox2.Text.Replace("'", "''") & "'"
        Comando = New OleDbCommand(Query, objConnection)
        Righe = Comando.ExecuteReader()
        Righe.Read()
        Dim NumeroRighe As Integer = Righe(0)
        Righe.Close()

        If NumeroRighe > 0 Then
            ' The row count above fixes how many times this reader is read. Both queries filter on
            ' the same CAMPOA6 value.
            Query = "SELECT CODICE,CampoA1,CampoA3,CampoN1,CampoV1,CampoV2,CampoN2 FROM Table20 WHERE CAMPOA6='" & ComboBox2.Text.Replace("'", "''") & "' ORDER BY CampoA6"
            Dim Comando1 As OleDbCommand = New OleDbCommand(Query, objConnection)
            Dim Righe1 As OleDbDataReader = Comando1.ExecuteReader
            For Contatore = 0 To NumeroRighe - 1
                Righe1.Read()

                If CheckBox1.Checked = True Then
                    ' Date literals are built as month/day/year between # signs, the order Access
                    ' SQL reads them in, whatever the UI culture.
                    Query = "SELECT SUM(Quantita) FROM Movimenti WHERE Merce=" & Righe1(0) & " AND Tipologia='CARICO' AND (Data>=#" & DateTimePicker1.Value.Month & "/" & DateTimePicker1.Value.Day & "/" & DateTimePicker1.Value.Year & "# AND DATA<=#" & DateTimePicker2.Value.Month & "/" & DateTimePicker2.Value.Day & "/" & DateTimePicker2.Value.Year & "#)"

                Else
                    Query = "SELECT SUM(Quantita) FROM Movimenti WHERE Merce=" & Righe1(0) & " AND Tipologia='CARICO'"

                End If
                Dim Comando1X As OleDbCommand = New OleDbCommand(Query, objConnection)
                Dim Righe1X As OleDbDataReader = Comando1X.ExecuteReader

                Righe1X.Read()

                Dim CaricoTotale As Integer
                Try
                    ' A SUM over no matching movements returns DBNull. The conversion throws, and
                    ' the load total falls back to 0.
                    CaricoTotale = Righe1X(0)
                Catch ex As Exception
                    CaricoTotale = 0
                End Try
                Righe1X.Close()

                ' The second figure comes from StatCli quantities when RadioButton1 is checked, or
                ' from SCARICO movements when RadioButton2 is checked. The query reuses the same
                ' date bounds when CheckBox1 is checked.
                If RadioButton1.Checked = True Then
                    If CheckBox1.Checked = True Then
                        Query = "SELECT SUM(Qta) FROM StatCli WHERE IDMerce=" & Righe1(0) & " AND (Data>=#" & DateTimePicker1.Value.Month & "/" & DateTimePicker1.Value.Day & "/" & DateTimePicker1.Value.Year & "# AND DATA<=#" & DateTimePicker2.Value.Month & "/" & DateTimePicker2.Value.Day & "/" & DateTimePicker2.Value.Year & "#)"
                    Else
                        Query = "SELECT SUM(Qta) FROM StatCli WHERE IDMerce=" & Righe1(0) & ""
                    End If
                End If
                If RadioButton2.Checked = True Then
                    If CheckBox1.Checked = True Then
                        Query = "SELECT SUM(Quantita) FROM Movimenti WHERE Merce=" & Righe1(0) & " AND Tipologia='SCARICO' AND (Data>=#" & DateTimePicker1.Value.Month & "/" & DateTimePicker1.Value.Day & "/" & DateTimePicker1.Value.Year & "# AND DATA<=#" & DateTimePicker2.Value.Month & "/" & DateTimePicker2.Value.Day & "/" & DateTimePicker2.Value.Year & "#)"
                    Else
                        Query = "SELECT SUM(Quantita) FROM Movimenti WHERE Merce=" & Righe1(0) & " AND Tipologia='SCARICO'"
                    End If
                End If

                Comando1X = New OleDbCommand(Query, objConnection)
                Righe1X = Comando1X.ExecuteReader

                Righe1X.Read()

                Dim CaricoTotaleQ As Integer
                Try

                    CaricoTotaleQ = Righe1X(0)
                Catch ex As Exception
                    CaricoTotaleQ = 0
                End Try
                Righe1X.Close()

                DataGridView3.Rows.Add(1)
                DataGridView3.Item(0, Contatore).Value = Righe1(0)
                DataGridView3.Item(1, Contatore).Value = Righe1(1)
                DataGridView3.Item(2, Contatore).Value = Righe1(2)
                DataGridView3.Item(3, Contatore).Value = CaricoTotale
                If CheckBox1.Checked = True Then
                    ' With the date filter on, the stock column is recomputed from the period's
                    ' movements instead of the stored CampoN1.
                    DataGridView3.Item(4, Contatore).Value = CalcolaGiacenza(DataGridView3.Item(0, Contatore).Value)
                Else
                    DataGridView3.Item(4, Contatore).Value = Righe1(3)
                End If
                ' Totale1 is an Integer, so each stock value is converted to a whole number as it
                ' is added.
                Totale1 = Totale1 + DataGridView3.Item(4, Contatore).Value
                Try
                    ' Shows the warehouse name when NomeMagazzino has one at index CampoN2. An
                    ' index out of range, or an unfilled array, throws, and the raw CampoN2 value
                    ' is shown instead.
                    DataGridView3.Item(5, Contatore).Value = NomeMagazzino(Righe1(6))
                Catch ex As Exception
                    DataGridView3.Item(5, Contatore).Value = Righe1(6)
                End Try
                DataGridView3.Item(6, Contatore).Value = CaricoTotaleQ
                ' Ratio of the second figure to the load total. For example, 30 / 120 × 100 gives
                ' "25 %". The / operator divides as Double, so a load of 0 gives infinity or NaN
                ' text rather than an exception.
                DataGridView3.Item(7, Contatore).Value = (CaricoTotaleQ / CaricoTotale * 100) & " %"
                DataGridView3.Item(8, Contatore).Value = Righe1(4)
                Totale2 = Totale2 + Righe1(4)
                DataGridView3.Item(9, Contatore).Value = Righe1(5)
                Totale3 = Totale3 + Righe1(5)
            Next
            Righe1.Close()
            ' The totals are shown only when at least one item matched. Otherwise the text boxes
            ' keep their previous values.
            TextBox4.Text = Totale1
            TextBox5.Text = "€ " & Totale2
            TextBox6.Text = "€ " & Totale3
        End If
    End Sub
    ''' <summary>
    ''' Returns loads minus unloads for one item within the date-picker range. It returns 0 early
    ''' when TextBox1 and TextBox2 are both empty or the item does not exist in Merce. The
    ''' declaration has no return type, so the result is Object holding a Double.
    ''' </summary>
    Function CalcolaGiacenza(ByVal IDMerce As Integer)
        If TextBox1.Text = "" And TextBox2.Text = "" Then
            Return 0
        End If

        Dim Comando As OleDbCommand
        Dim Query As String
        Dim Righe1X As OleDbDataReader
        Dim CaricoTotale As Double
        Dim ControlloNumero As Integer
        Dim CaricoTotale11 As Double
        Dim CaricoTotaleMeno11 As Double

        Dim dafare As String = DateTimePicker1.Value.Month & "/" & DateTimePicker1.Value.Day & "/" & DateTimePicker1.Value.Year
        Dim aFare As String = DateTimePicker2.Value.Month & "/" & DateTimePicker2.Value.Day & "/" & DateTimePicker2.Value.Year

        Query = "SELECT count(*) FROM Merce WHERE ID=" & IDMerce & ""

        Comando = New OleDbCommand(Query, objConnection)
        Righe1X = Comando.ExecuteReader
        Righe1X.Read()
        ControlloNumero = Righe1X(0)
        Righe1X.Close()

        If ControlloNumero < 1 Then
            Return 0
        End If

        ' Counting first avoids reading a DBNull SUM. A period with no movements leaves the total
        ' at 0.
        Query = "SELECT count(*) FROM Movimenti WHERE Merce=" & IDMerce & " and data>=#" & dafare & "# and Data<=#" & aFare & "# and Tipologia='CARICO'"
        Comando = New OleDbCommand(Query, objConnection)
        Righe1X = Comando.ExecuteReader
        Righe1X.Read()
        ControlloNumero = Righe1X(0)
        Righe1X.Close()

        CaricoTotale11 = 0
        If ControlloNumero > 0 Then
            Query = "SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & IDMerce & " and data>=#" & dafare & "# and DAta<=#" & aFare & "# and Tipologia='CARICO'"
            Comando = New OleDbCommand(Query, objConnection)
            Righe1X = Comando.ExecuteReader
            Righe1X.Read()
            CaricoTotale11 = Righe1X(0)
            Righe1X.Close()
        End If

        Query = "SELECT count(*) FROM Movimenti WHERE Merce=" & IDMerce & " and data>=#" & dafare & "# and DAta<=#" & aFare & "# and Tipologia='SCARICO'"
        Comando = New OleDbCommand(Query, objConnection)
        Righe1X = Comando.ExecuteReader
        Righe1X.Read()
        ControlloNumero = Righe1X(0)
        Righe1X.Close()

        CaricoTotaleMeno11 = 0
        If ControlloNumero > 0 Then
            Query = "SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & IDMerce & " and data>=#" & dafare & "# and DAta<=#" & aFare & "# and Tipologia='SCARICO'"
            Comando = New OleDbCommand(Query, objConnection)
            Righe1X = Comando.ExecuteReader
            Righe1X.Read()
            CaricoTotaleMeno11 = Righe1X(0)
            Righe1X.Close()
        End If

        ' For example, 50 loaded and 20 unloaded in the period give 30. More unloads than loads
        ' give a negative result.
        Return CaricoTotale11 - CaricoTotaleMeno11

    End Function

    ''' <summary>
    ''' RadioButton1 switches the second figure between StatCli and SCARICO, so every change
    ''' rebuilds the grid.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        SituazioneMerce5()
    End Sub

    Private Sub DateTimePicker1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged
        ' Dates only enter the queries while CheckBox1 is checked, so changes with the box
        ' unchecked would not alter the grid.
        If CheckBox1.Checked = True Then SituazioneMerce5()
    End Sub

    Private Sub DateTimePicker2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker2.ValueChanged
        If CheckBox1.Checked = True Then SituazioneMerce5()
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' Toggling the box switches every movement query and the stock column between
        ' period-bounded and all-time values.
        SituazioneMerce5()
    End Sub
    ''' <summary>
    ''' Opens ModMerce as an MDI child of Principale, then copies column 1 of the selected
    ''' DataGridView3 row into its TextBox1. This needs a current row in the grid.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ModMerce.MdiParent = Principale
        ModMerce.Show()
        ModMerce.TextBox1.Text = DataGridView3.Item(1, DataGridView3.CurrentRow.Index).Value
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        SituazioneFornitori()
    End Sub
    ''' <summary>
    ''' Clears DataGridView6 before calling PreparaGriglia and then RiempiGriglia, in that order.
    ''' </summary>
    Private Sub SituazioneFornitori()
        DataGridView6.Rows.Clear()
        PreparaGriglia()
        RiempiGriglia()
    End Sub
End Class
