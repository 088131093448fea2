' Builds a per-supplier summary of stock movements in DataGridView6 from a MySQL database.
' PreparaGriglia must run first: it adds one grid row for each Fornitori record, with zeroed
' counters. RiempiGriglia then adds each movement in the chosen date window to the row of the
' supplier of its goods, and it writes the overall totals to three text boxes. Both methods open
' the shared objConnection and objConnectionbis if they are closed, and close them again on exit.
' A double click on DataGridView2 copies two cells of the clicked row into ComboBox1 and
' ComboBox2.
Imports MySql.Data.MySqlClient

Partial Public Class zMarketing
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' RiempiGriglia reads these controls: CheckBox3 selects CARICO movements, CheckBox2 selects
    ''' SCARICO, and DateTimePicker3 sets the end of the window. TextBox12, TextBox11 and TextBox10
    ''' receive the totals.
    ''' </summary>
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents DateTimePicker3 As System.Windows.Forms.DateTimePicker


    Private Sub PreparaGriglia()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        If objConnectionbis.State = ConnectionState.Closed Then
            objConnectionbis.Open()
        End If

        Dim MiaQuery As String
        Dim comando As MySqlCommand
        Dim LettoreQuery As MySqlDataReader
        Dim NumRecord As Integer
        'Preparo la tabella fornitori
        MiaQuery = "SELECT Count(*) FROM Fornitori"
        ' The count is read first, so the grid gets exactly that many rows before the second query
        ' fills them in order.
        comando = New MySqlCommand(MiaQuery, objConnectionbis)
        LettoreQuery = comando.ExecuteReader()
        LettoreQuery.Read()
        NumRecord = LettoreQuery.Item(0)
        LettoreQuery.Close()

        ' With no suppliers, no rows are added, and RiempiGriglia will then find no row for any
        ' movement.
        If NumRecord > 0 Then
            DataGridView6.Rows.Add(NumRecord)
            MiaQuery = "SELECT * FROM Fornitori"

            Dim comando3 As MySqlCommand
            Dim LettoreQuery3 As MySqlDataReader
            comando3 = New MySqlCommand(MiaQuery, objConnectionbis)
            LettoreQuery3 = comando3.ExecuteReader()

            For intIndice = 0 To NumRecord - 1
                LettoreQuery3.Read()
                ' Column 0 holds the first Fornitori column, and RiempiGriglia matches it against
                ' Merce.FornitoreID to find a movement's row.
                DataGridView6.Rows(intIndice).Cells(0).Value = LettoreQuery3.Item(0)
                ' If the first name column is blank after trimming trailing spaces, the next two
                ' columns are joined with a space instead.
                If LettoreQuery3.Item(1).ToString.TrimEnd(" ") <> "" Then
                    DataGridView6.Rows(intIndice).Cells(1).Value = LettoreQuery3.Item(1)
                Else
                    DataGridView6.Rows(intIndice).Cells(1).Value = LettoreQuery3.Item(2) & " " & LettoreQuery3.Item(3)
                End If

                ' Column layout: 2 and 3 hold CARICO quantity and value, 4 and 5 hold SCARICO
                ' quantity and value, and 6 and 7 hold the net quantity and net value.
                DataGridView6.Rows(intIndice).Cells(2).Value = 0
                DataGridView6.Rows(intIndice).Cells(4).Value = 0
                DataGridView6.Rows(intIndice).Cells(6).Value = 0

                DataGridView6.Rows(intIndice).Cells(3).Value = "0,00"
                DataGridView6.Rows(intIndice).Cells(5).Value = "0,00"
                DataGridView6.Rows(intIndice).Cells(7).Value = "0,00"

                DataGridView6.Rows(intIndice).Cells(2).Style.BackColor = Color.Cyan
                DataGridView6.Rows(intIndice).Cells(3).Style.BackColor = Color.Cyan
                DataGridView6.Rows(intIndice).Cells(4).Style.BackColor = Color.Lime
                DataGridView6.Rows(intIndice).Cells(5).Style.BackColor = Color.Lime

            Next
            LettoreQuery3.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If objConnectionbis.State = ConnectionState.Open Then
            objConnectionbis.Close()
        End If
    End Sub

    Private Sub RiempiGriglia()


        Dim SqlWhereTipologiaDisplay, SqlWhereTipologiaDisplay2 As String


        Dim intMismistro As Integer

        Dim dblPrezzoStasera, dblPrezzoAcquisto As Double

        Dim Quantita As Integer

        Dim IndiceDaInserire As Integer

        Dim TotaleEntrate, TotaleUscite As Double

        Dim data_up As DateTime
        Dim data_down As DateTime

        ' The window is widened by one day on each side because the queries use strict > and <.
        ' For example, pickers set to 10 and 12 March give DATA > 9 March AND DATA < 13 March.
        data_up = DateTimePicker4.Value.Date.AddDays(-1)
        data_down = DateTimePicker3.Value.Date.AddDays(+1)

        Dim date_start, date_finish, tipologia, MiaData_up, MiaData_down As String
        Dim MiaQuery As String
        Dim comando, comando2 As MySqlCommand
        Dim LettoreQuery, LettoreQuery2 As MySqlDataReader
        Dim IDCOD As Integer


        MiaData_down = data_up.Month & "/" & data_up.Day & "/" & data_up.Year
        MiaData_up = data_down.Month & "/" & data_down.Day & "/" & data_down.Year
        tipologia = ""

        date_start = Principale.DataMySql(data_up, "D")
        date_finish = Principale.DataMySql(data_down, "D")

        'Query per definire le eccezioni di tipologia di movimento da tenere in considerazione nell;' implementare l;' array
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        If objConnectionbis.State = ConnectionState.Closed Then objConnectionbis.Open()

        ' The two fragments join into the Tipologia filter. Both boxes give AND (
        ' Tipologia='CARICO' OR Tipologia='SCARICO' ), CARICO alone gives AND ( Tipologia='CARICO'
        ' ), and SCARICO alone gives AND Tipologia='SCARICO'.
        If CheckBox3.Checked = True Then
            SqlWhereTipologiaDisplay = " AND ( Tipologia='CARICO' "
        Else
            SqlWhereTipologiaDisplay = ""
        End If
        If CheckBox2.Checked = True Then
            If CheckBox3.Checked = False Then
                SqlWhereTipologiaDisplay2 = " AND Tipologia='SCARICO'"
            Else
                SqlWhereTipologiaDisplay2 = " OR Tipologia='SCARICO' )"
            End If
        ElseIf CheckBox3.Checked = False Then 'Non viene selezionata nessuna tipologia di movimento, e neanche quella di carico quindi non visualizzo niente

            ' The query then has no Tipologia filter. Movements are still read, but both
            ' accumulation branches below require their box to be checked, so no counter changes.
            SqlWhereTipologiaDisplay2 = ""
        Else

            SqlWhereTipologiaDisplay2 = ")"

        End If

        'Gli indici partono da zero
        MiaQuery = "SELECT Count(*) FROM Movimenti WHERE DATA>@DataInizio AND DATA<@DataFine" & SqlWhereTipologiaDisplay & " " & SqlWhereTipologiaDisplay2
        ' The count sets how many rows the loop reads from the second reader, which uses the same
        ' WHERE clause.
        comando = New MySqlCommand(MiaQuery, objConnection)
        comando.Parameters.AddWithValue("@DataInizio", date_start)
        comando.Parameters.AddWithValue("@DataFine", date_finish)
        LettoreQuery = comando.ExecuteReader()
        LettoreQuery.Read()
        intMismistro = LettoreQuery.Item(0)
        LettoreQuery.Close()

        MiaQuery = "SELECT Merce,Tipologia,Quantita FROM Movimenti WHERE DATA>@DataInizio AND DATA<@DataFine" & SqlWhereTipologiaDisplay & " " & SqlWhereTipologiaDisplay2
        ' LettoreQuery2 stays open on objConnectionbis for the whole loop, so the per-movement
        ' lookups run on objConnection, which has no open reader.
        comando2 = New MySqlCommand(MiaQuery, objConnectionbis)
        comando2.Parameters.AddWithValue("@DataInizio", date_start)
        comando2.Parameters.AddWithValue("@DataFine", date_finish)
        LettoreQuery2 = comando2.ExecuteReader()


        For intIndice = 0 To intMismistro - 1
            LettoreQuery2.Read() 'Leggo la prima riga e così viene riscritta di nuovo

            tipologia = LettoreQuery2.Item(1)

            Quantita = LettoreQuery2.Item(2)

            'Query per definire qual' è il Codice Materiale che mi serve per valorizzarle nella griglia sui prezzi
            MiaQuery = "SELECT FornitoreID FROM Merce WHERE ID=@ID"
            comando = New MySqlCommand(MiaQuery, objConnection)
            comando.Parameters.AddWithValue("@ID", LettoreQuery2.Item(0))
            LettoreQuery = comando.ExecuteReader()
            ' A movement whose goods have no Merce record gets supplier -1.
            If LettoreQuery.Read() Then IDCOD = LettoreQuery.Item(0) Else IDCOD = -1

            LettoreQuery.Close()
            'Query per definire il prezzo di vendita/acquisto per ogni singolo movimento da tenere in considerazione, sia quello che qui quello sulla griglia

            MiaQuery = "SELECT PrezzoV,PrezzoA FROM Materiale WHERE Merce=@Merce"
            comando = New MySqlCommand(MiaQuery, objConnection)
            comando.Parameters.AddWithValue("@Merce", LettoreQuery2.Item(0))
            LettoreQuery = comando.ExecuteReader()
            LettoreQuery.Read()
            ' If reading a price throws, for example because no Materiale row was read or the
            ' value cannot be converted, that price counts as 0.
            Try
                dblPrezzoStasera = LettoreQuery.Item(0)
            Catch ex As Exception
                dblPrezzoStasera = 0
            End Try
            Try
                dblPrezzoAcquisto = LettoreQuery.Item(1)
            Catch ex As Exception
                dblPrezzoAcquisto = 0
            End Try

            LettoreQuery.Close()


                'Determinazione della ID per la grid
                IndiceDaInserire = -1
                ' The last row whose column 0 equals the supplier wins. If no row matches, the
                ' movement is skipped entirely, and it adds nothing to the totals.
                For cont_grid = 0 To DataGridView6.Rows.Count - 1
                    If DataGridView6.Rows(cont_grid).Cells(0).Value = IDCOD Then
                        IndiceDaInserire = cont_grid

                    End If
                Next
                If IndiceDaInserire = -1 Then Continue For


            ' CARICO is valued at purchase price. For example, 5 units at PrezzoA 2 add 5 to cell
            ' 2, add 10 to cell 3 and 5 to cell 6, and subtract 10 from cell 7.
            If tipologia = "CARICO" And CheckBox3.Checked = True And IDCOD <> "-1" Then


                With DataGridView6.Rows(IndiceDaInserire).Cells(2)
                    .Value = .Value + Quantita

                End With

                With DataGridView6.Rows(IndiceDaInserire).Cells(3)
                    .Value = .Value + (Quantita * dblPrezzoAcquisto)

                End With

                With DataGridView6.Rows(IndiceDaInserire).Cells(6)
                    .Value = .Value + Quantita

                End With
                With DataGridView6.Rows(IndiceDaInserire).Cells(7)
                    .Value = .Value - (Quantita * dblPrezzoAcquisto)

                End With

                ' TotaleEntrate sums purchase cost. Only movements that reached a grid row count
                ' toward it.
                TotaleEntrate = TotaleEntrate + Quantita * dblPrezzoAcquisto

            End If

            ' SCARICO is valued at sale price. For example, 3 units at PrezzoV 4 add 3 to cell 4,
            ' add 12 to cell 5, subtract 3 from cell 6 and add 12 to cell 7. After the CARICO
            ' example above, the net values are 2 units and 2 in value.
            If tipologia = "SCARICO" And CheckBox2.Checked = True And IDCOD <> "-1" Then

                With DataGridView6.Rows(IndiceDaInserire).Cells(4)
                    .Value = .Value + Quantita

                End With
                With DataGridView6.Rows(IndiceDaInserire).Cells(5)
                    .Value = .Value + (Quantita * dblPrezzoStasera) 'cambio a prezzo di vendita

                End With

                With DataGridView6.Rows(IndiceDaInserire).Cells(6)
                    .Value = .Value - Quantita

                End With
                With DataGridView6.Rows(IndiceDaInserire).Cells(7)
                    .Value = .Value + (Quantita * dblPrezzoStasera) 'cambio a prezzo di vendita


                End With

                ' TotaleUscite sums sale value for the SCARICO movements that were counted.
                TotaleUscite = TotaleUscite + Quantita * dblPrezzoStasera

            End If

            'Riscrive i numeri di giacenza e di incasso in rosso se negativi e in verde altrimenti

            ' Goods whose supplier is -1 are in no row of the grid.
            If IDCOD <> "-1" Then
                ' The colours are reapplied after every movement, so each row shows the sign of
                ' its running net values.
                If DataGridView6.Rows(IndiceDaInserire).Cells(6).Value < 0 Then
                    DataGridView6.Rows(IndiceDaInserire).Cells(6).Style.ForeColor = Color.Red
                Else
                    DataGridView6.Rows(IndiceDaInserire).Cells(6).Style.ForeColor = Color.Green
                End If

                If DataGridView6.Rows(IndiceDaInserire).Cells(7).Value < 0 Then
                    DataGridView6.Rows(IndiceDaInserire).Cells(7).Style.ForeColor = Color.Red
                Else
                    DataGridView6.Rows(IndiceDaInserire).Cells(7).Style.ForeColor = Color.Green
                End If
            End If


        Next
        LettoreQuery2.Close()

        TextBox12.Text = TotaleEntrate
        TextBox11.Text = TotaleUscite


        ' Sales value minus purchase cost. For example, 12 − 10 = 2 shows in green, while zero or
        ' a negative result shows in red.
        TextBox10.Text = TotaleUscite - TotaleEntrate


        If (TotaleUscite - TotaleEntrate) > 0 Then
            TextBox10.ForeColor = Color.Green
        Else
            TextBox10.ForeColor = Color.Red
        End If


        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If objConnectionbis.State = ConnectionState.Open Then objConnectionbis.Close()

    End Sub

    Private Sub DataGridView2_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellContentClick

    End Sub


    Private Sub DataGridView2_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellDoubleClick

        ' Column 1 of the clicked row goes to ComboBox1 and column 2 to ComboBox2, through
        ' SelectedItem.
        ComboBox1.SelectedItem = DataGridView2.Item(1, DataGridView2.CurrentRow.Index).Value
        ComboBox2.SelectedItem = DataGridView2.Item(2, DataGridView2.CurrentRow.Index).Value

    End Sub


End Class
