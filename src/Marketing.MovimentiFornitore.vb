' Builds a per-supplier summary of goods movements in DataGridView6 from an OleDb database.
' PreparaGriglia adds one row per Fornitori record with zeroed counters and coloured cells.
' RiempiGriglia then reads the Movimenti records in a date range, filtered by two checkboxes. It
' maps each movement's goods to a supplier through Merce and to prices through Materiale, adds the
' quantities and values into that supplier's row, and writes the overall totals to three text
' boxes. PreparaGriglia has to run first, because RiempiGriglia only updates existing rows and
' skips movements with no matching row. Both methods open the shared objConnection if it is closed
' and close it when done.
Imports System.Data.OleDb
Partial Public Class Marketing
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' CheckBox3 lets CARICO movements through and CheckBox2 lets SCARICO movements through;
    ''' DateTimePicker3 is the end of the date range; TextBox12, TextBox11 and TextBox10 receive the
    ''' load total, the unload total and their difference.
    ''' </summary>
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents DateTimePicker3 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox


    ''' <summary>
    ''' Counts the suppliers first and adds that many grid rows in one call, then fills them in
    ''' reader order. Each Read pairs the n-th supplier record with grid row n.
    ''' </summary>
    Private Sub PreparaGriglia()

        Dim sql As Object

        If objConnection.State = System.Data.ConnectionState.Closed Then
            objConnection.Open()
        End If


        'conto le righe da aggiugere alla datagrid


        Dim oleCmd3 As OleDbCommand
        Dim dbReader3 As OleDbDataReader


        sql = "SELECT Count(*) FROM Fornitori"

        oleCmd3 = New OleDbCommand(sql, objConnection)
        dbReader3 = oleCmd3.ExecuteReader()

        dbReader3.Read()
        ' aggiungo le righe

        Dim conta As Integer
        conta = dbReader3(0)
        dbReader3.Close()
        ' With no suppliers, no rows are added and the method goes straight to closing the
        ' connection.
        If Not conta <= 0 Then

            DataGridView6.Rows.Add(conta)


            sql = "SELECT * FROM Fornitori"
            Dim comando As New OleDbCommand(sql, objConnection)


            Dim lettura As OleDbDataReader

            lettura = comando.ExecuteReader()

            Dim i As Integer

            For i = 0 To conta - 1


                lettura.Read()

                ' Column 0 keeps the supplier ID, which RiempiGriglia compares against to find the
                ' row for a movement.
                DataGridView6.Rows(i).Cells(0).Value = lettura(0)


                ' TrimEnd removes trailing spaces, so a name made only of spaces counts as blank
                ' and the second and third fields are shown instead, joined by a space.
                If lettura(1).ToString.TrimEnd(" ") <> "" Then
                    DataGridView6.Rows(i).Cells(1).Value = lettura(1)
                Else
                    DataGridView6.Rows(i).Cells(1).Value = lettura(2) & " " & lettura(3)

                End If
                ' Columns 2, 4 and 6 hold quantities, and 3, 5 and 7 hold values. RiempiGriglia
                ' adds to them, so they must start at zero.
                DataGridView6.Rows(i).Cells(2).Value = 0
                DataGridView6.Rows(i).Cells(4).Value = 0
                DataGridView6.Rows(i).Cells(6).Value = 0
                DataGridView6.Rows(i).Cells(3).Value = "0,00"
                DataGridView6.Rows(i).Cells(5).Value = "0,00"
                DataGridView6.Rows(i).Cells(7).Value = "0,00"

                DataGridView6.Rows(i).Cells(2).Style.BackColor = Color.Cyan
                DataGridView6.Rows(i).Cells(3).Style.BackColor = Color.Cyan
                DataGridView6.Rows(i).Cells(4).Style.BackColor = Color.Lime
                DataGridView6.Rows(i).Cells(5).Style.BackColor = Color.Lime


            Next i
            lettura.Close()

        End If
        If objConnection.State = System.Data.ConnectionState.Open Then
            objConnection.Close()
        End If


    End Sub

    Private Sub RiempiGriglia()
        Dim querydatesearch1, querysearch2 As String
        Dim oleCmd1, oleCmd2 As OleDbCommand

        Dim date_start, date_end As Date

        ' The query uses strict comparisons, so each bound is moved out by one day to include both
        ' chosen days. For example, picking 10 to 12 gives DATA>9 AND DATA<13, which also keeps
        ' times later on day 12.
        date_start = DateTimePicker4.Value.Date
        date_start = date_start.AddDays(-1)
        date_end = DateTimePicker3.Value.Date
        date_end = date_end.AddDays(1)

        Dim tipologia As String = ""


        If objConnection.State = System.Data.ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim dbReader1, dbReader2 As OleDbDataReader

        Dim quantita, IDfornitore, righe, riga As Integer
        Dim prezzoa As Double
        Dim Prezzov As Double
        'leggo le tipologie

        Dim qt1, qt2 As String

        ' Filter cases: both boxes give " AND ( Tipologia='CARICO'  OR Tipologia='SCARICO' )",
        ' only CheckBox3 gives " AND ( Tipologia='CARICO' )", only CheckBox2 gives " AND
        ' Tipologia='SCARICO'", and neither adds no filter. The brackets keep the OR inside the
        ' date condition.
        If CheckBox3.Checked = True Then qt1 = " AND ( Tipologia='CARICO' " Else qt1 = ""
        If CheckBox2.Checked = True Then
            If CheckBox3.Checked = False Then qt2 = " AND Tipologia='SCARICO'" Else qt2 = " OR Tipologia='SCARICO' )"
        Else
            If CheckBox3.Checked = False Then qt2 = "" Else qt2 = ")"
        End If

        ' The count uses the same filter as the data query, so righe equals the number of records
        ' the loop reads.
        querydatesearch1 = "SELECT Count(*) FROM Movimenti WHERE DATA>? AND DATA<?" & qt1 & " " & qt2
        Dim oleCmd3 As OleDbCommand
        Dim dbReader3 As OleDbDataReader


        oleCmd3 = New OleDbCommand(querydatesearch1, objConnection)
        ' OleDb binds ? placeholders by position, so the start date must be added before the end
        ' date; the names do not matter.
        oleCmd3.Parameters.Add("@inizio", OleDbType.Date).Value = date_start
        oleCmd3.Parameters.Add("@fine", OleDbType.Date).Value = date_end
        dbReader3 = oleCmd3.ExecuteReader()

        dbReader3.Read()


        'conto i valori trovati dalla query
        righe = dbReader3(0)
        dbReader3.Close()


        querydatesearch1 = "SELECT Merce,Tipologia,Quantita FROM Movimenti WHERE DATA>? AND DATA<?" & qt1 & " " & qt2
        oleCmd1 = New OleDbCommand(querydatesearch1, objConnection)
        oleCmd1.Parameters.Add("@inizio", OleDbType.Date).Value = date_start
        oleCmd1.Parameters.Add("@fine", OleDbType.Date).Value = date_end


        dbReader1 = oleCmd1.ExecuteReader()

        Dim i, n As Integer
        Dim carico_t As Double = 0
        Dim scarico_t As Double = 0
        For i = 0 To righe - 1
            dbReader1.Read()

            tipologia = dbReader1(1)


            quantita = dbReader1(2)


            'prendo l'ID del fornitore
            querysearch2 = "SELECT FornitoreID FROM Merce WHERE ID=?"
            oleCmd2 = New OleDbCommand(querysearch2, objConnection)
            oleCmd2.Parameters.AddWithValue("@id", dbReader1(0))

            dbReader2 = oleCmd2.ExecuteReader()
            ' When the goods have no Merce record, -1 is used, so the scan below normally finds no
            ' row and the movement is skipped.
            If dbReader2.Read() Then IDfornitore = dbReader2(0) Else IDfornitore = -1
            dbReader2.Close()

            querysearch2 = "SELECT PrezzoV,PrezzoA FROM Materiale WHERE Merce=?"
            Dim oleCmd4 As OleDbCommand = New OleDbCommand(querysearch2, objConnection)
            oleCmd4.Parameters.AddWithValue("@merce", dbReader1(0))

            Dim dbReader4 As OleDbDataReader
            dbReader4 = oleCmd4.ExecuteReader()
            dbReader4.Read()
            ' If no Materiale row was read, or the field is null or not numeric, the price falls
            ' back to 0.
            Try
                Prezzov = CDbl(dbReader4(0))
            Catch ex As Exception
                Prezzov = 0
            End Try
            Try

                prezzoa = CDbl(dbReader4(1))
            Catch ex As Exception
                prezzoa = 0
            End Try

            dbReader4.Close()

            riga = -1
            ' A linear scan over all rows; if several rows share the ID, the last one wins.
            For n = 0 To DataGridView6.Rows.Count - 1
                If DataGridView6.Rows(n).Cells(0).Value = IDfornitore Then
                    riga = n
                End If

            Next
            If riga = -1 Then Continue For

            ' A load adds its quantity and its value at purchase price to columns 2 and 3, raises
            ' the quantity balance and lowers the value balance. An unload does the reverse at
            ' sale price. For example, loading 5 at PrezzoA 2 and unloading 3 at PrezzoV 4 leaves
            ' column 6 at 2 and column 7 at -10+12=2.
            If tipologia = "CARICO" And CheckBox3.Checked And IDfornitore <> "-1" Then
                DataGridView6.Rows(riga).Cells(2).Value += quantita
                DataGridView6.Rows(riga).Cells(3).Value += quantita * prezzoa
                DataGridView6.Rows(riga).Cells(6).Value += quantita
                DataGridView6.Rows(riga).Cells(7).Value -= quantita * prezzoa

                carico_t += quantita * prezzoa
            End If


            If tipologia = "SCARICO" And CheckBox2.Checked And IDfornitore <> "-1" Then
                DataGridView6.Rows(riga).Cells(4).Value += quantita
                DataGridView6.Rows(riga).Cells(5).Value += quantita * Prezzov
                DataGridView6.Rows(riga).Cells(6).Value -= quantita
                DataGridView6.Rows(riga).Cells(7).Value += quantita * Prezzov
                scarico_t += quantita * Prezzov

            End If

            ' A zero balance is shown green, a negative one red: only goods with a supplier have a row.
            If IDfornitore <> "-1" Then
                If DataGridView6.Rows(riga).Cells(6).Value < 0 Then DataGridView6.Rows(riga).Cells(6).Style.ForeColor = Color.Red Else DataGridView6.Rows(riga).Cells(6).Style.ForeColor = Color.Green
                If DataGridView6.Rows(riga).Cells(7).Value < 0 Then DataGridView6.Rows(riga).Cells(7).Style.ForeColor = Color.Red Else DataGridView6.Rows(riga).Cells(7).Style.ForeColor = Color.Green
            End If

        Next

        dbReader1.Close()

        ' TextBox10 shows unload value minus load value; it is green only when this is strictly
        ' positive, so a zero margin shows red. For example, 12-10=2 is green.
        TextBox12.Text = carico_t
        TextBox11.Text = scarico_t
        TextBox10.Text = scarico_t - carico_t
        If scarico_t - carico_t > 0 Then TextBox10.ForeColor = Color.Green Else TextBox10.ForeColor = Color.Red
        If objConnection.State = System.Data.ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    Private Sub DataGridView2_CellContentClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellContentClick

    End Sub

    ''' <summary>
    ''' Double-clicking a row copies its second and third cells into the selections of ComboBox1 and
    ''' ComboBox2.
    ''' </summary>
    Private Sub DataGridView2_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellDoubleClick
        ComboBox1.SelectedItem = DataGridView2.Item(1, DataGridView2.CurrentRow.Index).Value
        ComboBox2.SelectedItem = DataGridView2.Item(2, DataGridView2.CurrentRow.Index).Value

    End Sub

End Class
