' Builds a stock list for one warehouse, or for all of them, as of the date in DateTimePicker1,
' from the load, unload and transfer rows of the Movimenti table. It shows each listed item's
' details from Merce in DataGridView1. The Load handler fills ComboBox1 and the MAGAZZINO array
' side by side, so riempilista can turn the selected index into a warehouse ID; Button1 clears the
' grid and then calls riempilista. riempilista walks the distinct item list on one connection
' while it runs per-item count and sum queries on the other, then filters items by the stock-level
' and text options and writes a total into Label15.
Imports MySql.Data.MySqlClient

Partial Public Class zInventarioMagazzini
    Inherits Form

    ''' <summary>
    ''' Built once, when the form instance is created, from the server, database, user and password
    ''' boxes on Principale, so later edits to those boxes reach only a newly created form.
    ''' riempilista runs its count, sum and detail queries here, and Load reads the warehouse list
    ''' here.
    ''' </summary>
    Private objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' Same connection string as objConnection; riempilista keeps only the distinct item reader
    ''' open on it while its loop runs.
    ''' </summary>
    Private objConnectionbis As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' Warehouse IDs at the indexes of their names in ComboBox1, as in zSpostaMerce.
    ''' </summary>
    Private MAGAZZINO(50000) As Integer

    ''' <summary>
    ''' Adds one grid row per item whose computed stock passes the CheckBox17/CheckBox18 rule and
    ''' the optional text filter, counting only movements dated on or before the chosen day. For one
    ''' warehouse the stock is loads plus transfers in, minus unloads and transfers out; for "Tutti"
    ''' it is loads minus unloads. Existing rows are not removed, which is why Button1 clears the
    ''' grid first.
    ''' </summary>
    Private Sub riempilista()
        ' Any runtime error jumps to errorHandler; the normal path also falls through to that
        ' label, where Err.Number is 0 and nothing more happens.
        On Error GoTo errorHandler
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' The item list is read on objConnectionbis while the counts run on objConnection: one
        ' MySQL connection serves one open reader at a time.
        If objConnectionbis.State = ConnectionState.Closed Then objConnectionbis.Open()
        Dim sDate As String
        Dim dataOggi As Object = Date.Today
        sDate = dataOggi.Month & "/" & dataOggi.Day & "/" & dataOggi.Year
        Dim sSQL, queryFiltro As String
        Dim idMerce As Integer
        Dim Carico, Scarico, Inserito As Double

        Dim com As MySqlCommand
        Dim reader, reader0 As MySqlDataReader
        Dim k, h, w As Integer, b As Object, x As Integer, y As Object
        Dim res As Integer
        ' This replaces the value set above, in the server's year-month-day form, between quotes in
        ' the SQL.
        sDate = Principale.DataMySql(DateTimePicker1.Value.Date, "D")

        ' The text filter stays empty unless CheckBox16 is checked; then RadioButton5 matches
        ' Campo1 and RadioButton7 matches FornitoreNome, and if both were checked the later
        ' assignment, FornitoreNome, wins. With neither radio button checked the filter stays
        ' empty.
        queryFiltro = ""
        If CheckBox16.Checked Then
            If RadioButton5.Checked Then
                queryFiltro = " AND Campo1 LIKE @filtro"
            End If
            If RadioButton7.Checked Then
                queryFiltro = " AND FornitoreNome LIKE @filtro"
            End If
        End If
        ' Any selection other than the "Tutti" entry is a single warehouse, its ID looked up in
        ' MAGAZZINO by the same index ComboBox1 shows it at.
        If ComboBox1.Text <> "Tutti" Then
            ' Counts the distinct items that arrived in the warehouse through Magazzino2 up to the
            ' date; this count fixes how many rows the loop below reads from the item list, so
            ' both queries need the same WHERE conditions.
            sSQL = "SELECT count(*) FROM ( SELECT distinct(Merce) FROM Movimenti WHERE Data<='" & sDate & "' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex) & ") AS T"
            com = New MySqlCommand(sSQL, objConnection)
            reader = com.ExecuteReader

            reader.Read()
            res = reader.Item(0)
            reader.Close()

            If res > 0 Then
                sSQL = "SELECT distinct(Merce) FROM Movimenti WHERE DAta<='" & sDate & "' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                com = New MySqlCommand(sSQL, objConnectionbis)
                reader = com.ExecuteReader
                ' Reads exactly res rows; each pass keeps reader on the current item while reader0
                ' opens and closes one query at a time on objConnection.
                For k = 0 To res - 1
                    reader.Read()
                    'controllo carichi
                    sSQL = "SELECT count(*) FROM Movimenti WHERE Merce=" & reader.Item(0) & " and DAta<='" & sDate & "' and Tipologia='CARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                    com = New MySqlCommand(sSQL, objConnection)
                    reader0 = com.ExecuteReader

                    reader0.Read()
                    Carico = reader0.Item(0)
                    reader0.Close()
                    Dim totCarico As Double
                    totCarico = 0
                    If Carico > 0 Then
                        sSQL = "SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & reader.Item(0) & " and DAta<='" & sDate & "' and Tipologia='CARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                        com = New MySqlCommand(sSQL, objConnection)
                        reader0 = com.ExecuteReader

                        reader0.Read()
                        totCarico = reader0.Item(0)
                        reader0.Close()
                    End If


                    'controllo scarichi
                    sSQL = "SELECT count(*) FROM Movimenti WHERE Merce=" & reader.Item(0) & " and DAta<='" & sDate & "' and Tipologia='SCARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                    com = New MySqlCommand(sSQL, objConnection)
                    reader0 = com.ExecuteReader

                    reader0.Read()
                    Scarico = reader0.Item(0)
                    reader0.Close()
                    Dim totScarico As Double
                    totScarico = 0
                    If Scarico > 0 Then
                        sSQL = "SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & reader.Item(0) & " and DAta<='" & sDate & "' and Tipologia='SCARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                        com = New MySqlCommand(sSQL, objConnection)
                        reader0 = com.ExecuteReader

                        reader0.Read()
                        totScarico = reader0.Item(0)
                        reader0.Close()
                    End If

                    'controllo spostamenti_RIMOSSI
                    sSQL = "SELECT count(*) FROM Movimenti WHERE Merce=" & reader.Item(0) & " and DAta<='" & sDate & "' and Tipologia='SPOSTAMENTO' and Magazzino1=" & MAGAZZINO(ComboBox1.SelectedIndex)
                    com = New MySqlCommand(sSQL, objConnection)
                    reader0 = com.ExecuteReader

                    reader0.Read()
                    Scarico = reader0.Item(0)
                    reader0.Close()
                    Dim totSC3 As Double
                    totSC3 = 0
                    If Scarico > 0 Then
                        sSQL = "SELECT Quantita FROM Movimenti WHERE Merce=" & reader.Item(0) & " and DAta<='" & sDate & "' and Tipologia='SPOSTAMENTO' and Magazzino1=" & MAGAZZINO(ComboBox1.SelectedIndex)
                        com = New MySqlCommand(sSQL, objConnection)
                        reader0 = com.ExecuteReader

                        For x = 0 To Scarico - 1
                            reader0.Read()
                            y = reader0.Item(0)
                            totSC3 = totSC3 + reader0.Item(0)
                        Next
                        reader0.Close()
                    End If

                    'controllo spostamenti_INSERITI
                    sSQL = "SELECT count(*) FROM Movimenti WHERE Merce=" & reader.Item(0) & " and DAta<='" & sDate & "' and Tipologia='SPOSTAMENTO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                    com = New MySqlCommand(sSQL, objConnection)
                    reader0 = com.ExecuteReader

                    reader0.Read()
                    Carico = reader0.Item(0)
                    reader0.Close()

                    Dim totSP3 As Double
                    totSP3 = 0
                    If Carico > 0 Then
                        sSQL = "SELECT Quantita FROM Movimenti WHERE Merce=" & reader.Item(0) & " and DAta<='" & sDate & "' and Tipologia='SPOSTAMENTO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                        com = New MySqlCommand(sSQL, objConnection)
                        reader0 = com.ExecuteReader
                        For w = 0 To Carico - 1
                            reader0.Read()
                            b = reader0.Item(0)
                            totSP3 = totSP3 + reader0.Item(0)

                        Next
                        reader0.Close()
                    End If


                    ' Example: loads 10, transfers in 3, unloads 4 and transfers out 2 give 10 + 3
                    ' - (4 + 2) = 7.
                    Inserito = totCarico + totSP3 - (totScarico + totSC3)
                    idMerce = reader.Item(0)

                    ' With CheckBox17 and CheckBox18 both unchecked every item passes, since any
                    ' value is above 0 or below 1; with only CheckBox18 checked only positive
                    ' stock passes; with only CheckBox17 checked, stock below NumericUpDown1.Value
                    ' or below 1 passes. For example, with only CheckBox17 checked and
                    ' NumericUpDown1 at 5, stock 7 is skipped and stock 3 is shown.
                    If (Inserito > 0 And CheckBox17.Checked = False) Or (Inserito < NumericUpDown1.Value And CheckBox17.Checked = True And CheckBox18.Checked = False) Or (Inserito < 1 And CheckBox18.Checked = False) Then
                        ' The item counts only if it matches queryFiltro; @filtro wraps TextBox14
                        ' in % so the text may appear anywhere in the field, and the parameter is
                        ' added even when queryFiltro is empty and the query does not use it.
                        sSQL = "SELECT count(*) FROM Merce WHERE ID=" & idMerce & queryFiltro
                        com = New MySqlCommand(sSQL, objConnection)
                        com.Parameters.AddWithValue("@filtro", "%" & TextBox14.Text & "%")
                        reader0 = com.ExecuteReader
                        reader0.Read()
                        h = reader0.Item(0)
                        reader0.Close()
                        If h <> 0 Then
                            ' Rows.Add(1) appends one empty row, and every cell below is written
                            ' into the last row, so the new row must stay last until its cells are
                            ' filled.
                            DataGridView1.Rows.Add(1)
                            sSQL = "SELECT * FROM Merce WHERE ID=" & idMerce
                            com = New MySqlCommand(sSQL, objConnection)
                            reader0 = com.ExecuteReader

                            reader0.Read()
                            ' Merce columns are read by position, so the grid layout depends on
                            ' the table's column order: cell 0 is column 0, cell 1 is the computed
                            ' stock, and cells 2 to 13 are columns 1 to 12, with cell 5 handled
                            ' apart.
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(0).Value = reader0.Item(0)
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(1).Value = Inserito
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(2).Value = reader0.Item(1)
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(3).Value = reader0.Item(2)
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(4).Value = reader0.Item(3)
                            ' Cell 5 shows column 4 alone when its text equals that of column 19,
                            ' otherwise column 4 followed by column 19 in brackets, as in "A (B)".
                            If reader0.Item(19).ToString = reader0.Item(4).ToString Then
                                DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(5).Value = reader0.Item(4)
                            Else
                                DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(5).Value = reader0.Item(4) & " (" & reader0.Item(19) & ")"
                            End If
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(6).Value = reader0.Item(5)
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(7).Value = reader0.Item(6)
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(8).Value = reader0.Item(7)
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(9).Value = reader0.Item(8)
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(10).Value = reader0.Item(9)
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(11).Value = reader0.Item(10)
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(12).Value = reader0.Item(11)
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(13).Value = reader0.Item(12)
                            ' Cell 14 joins columns 13 to 16 with no separator; column 18 is not
                            ' shown anywhere.
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(14).Value = reader0.Item(13) & reader0.Item(14) & reader0.Item(15) & reader0.Item(16)
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(15).Value = reader0.Item(17)
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(16).Value = reader0.Item(19)


                            reader0.Close()
                        End If
                    End If
                Next
                reader.Close()
            End If


        Else
            ' For "Tutti" the item list and all counts ignore the warehouse columns.
            sSQL = "SELECT count(*) FROM (SELECT DISTINCT(Merce) FROM Movimenti WHERE DAta<='" & sDate & "') AS T"
            com = New MySqlCommand(sSQL, objConnection)
            reader = com.ExecuteReader

            reader.Read()
            res = reader.Item(0)
            reader.Close()

            If res > 0 Then
                sSQL = "SELECT DISTINCT(Merce) FROM Movimenti WHERE DAta<='" & sDate & "'"
                com = New MySqlCommand(sSQL, objConnectionbis)
                reader = com.ExecuteReader
                For k = 0 To res - 1
                    reader.Read()
                    'controllo carichi
                    sSQL = "SELECT count(*) FROM Movimenti WHERE Merce=" & reader.Item(0) & " and DAta<='" & sDate & "' and Tipologia='CARICO'"
                    com = New MySqlCommand(sSQL, objConnection)
                    reader0 = com.ExecuteReader

                    reader0.Read()
                    Carico = reader0.Item(0)
                    reader0.Close()
                    Dim totCarico As Double
                    totCarico = 0
                    If Carico > 0 Then
                        sSQL = "SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & reader.Item(0) & " and DAta<='" & sDate & "' and Tipologia='CARICO'"
                        com = New MySqlCommand(sSQL, objConnection)
                        reader0 = com.ExecuteReader

                        reader0.Read()
                        totCarico = reader0.Item(0)
                        reader0.Close()
                    End If


                    'controllo scarichi
                    sSQL = "SELECT count(*) FROM Movimenti WHERE Merce=" & reader.Item(0) & " and DAta<='" & sDate & "' and Tipologia='SCARICO'"
                    com = New MySqlCommand(sSQL, objConnection)
                    reader0 = com.ExecuteReader

                    reader0.Read()
                    Scarico = reader0.Item(0)
                    reader0.Close()
                    Dim totScarico As Double
                    totScarico = 0
                    If Scarico > 0 Then
                        sSQL = "SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & reader.Item(0) & " and DAta<='" & sDate & "' and Tipologia='SCARICO'"
                        com = New MySqlCommand(sSQL, objConnection)
                        reader0 = com.ExecuteReader

                        reader0.Read()
                        totScarico = reader0.Item(0)
                        reader0.Close()
                    End If

                    ' Transfers are left out: in the branch above each one is subtracted from its
                    ' Magazzino1 warehouse and added to its Magazzino2 warehouse, so across all
                    ' warehouses they add up to zero. Example: loads 10 and unloads 4 give 6.
                    Inserito = totCarico - totScarico
                    idMerce = reader.Item(0)

                    ' Same stock rule, text filter and column layout as in the single-warehouse
                    ' branch.
                    If (Inserito > 0 And CheckBox17.Checked = False) Or (Inserito < NumericUpDown1.Value And CheckBox17.Checked = True And CheckBox18.Checked = False) Or (Inserito < 1 And CheckBox18.Checked = False) Then
                        sSQL = "SELECT count(*) FROM Merce WHERE ID=" & idMerce & queryFiltro
                        com = New MySqlCommand(sSQL, objConnection)
                        com.Parameters.AddWithValue("@filtro", "%" & TextBox14.Text & "%")
                        reader0 = com.ExecuteReader
                        reader0.Read()
                        h = reader0.Item(0)
                        reader0.Close()
                        If h <> 0 Then
                            DataGridView1.Rows.Add(1)
                            sSQL = "SELECT * FROM Merce WHERE ID=" & idMerce
                            com = New MySqlCommand(sSQL, objConnection)
                            reader0 = com.ExecuteReader

                            reader0.Read()
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(0).Value = reader0.Item(0)
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(1).Value = Inserito
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(2).Value = reader0.Item(1)
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(3).Value = reader0.Item(2)
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(4).Value = reader0.Item(3)
                            If reader0.Item(19).ToString = reader0.Item(4).ToString Then
                                DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(5).Value = reader0.Item(4)
                            Else
                                DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(5).Value = reader0.Item(4) & " (" & reader0.Item(19) & ")"
                            End If
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(6).Value = reader0.Item(5)
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(7).Value = reader0.Item(6)
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(8).Value = reader0.Item(7)
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(9).Value = reader0.Item(8)
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(10).Value = reader0.Item(9)
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(11).Value = reader0.Item(10)
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(12).Value = reader0.Item(11)
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(13).Value = reader0.Item(12)
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(14).Value = reader0.Item(13) & reader0.Item(14) & reader0.Item(15) & reader0.Item(16)
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(15).Value = reader0.Item(17)
                            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(16).Value = reader0.Item(19)


                            reader0.Close()
                        End If
                    End If
                Next
                reader.Close()

            End If


        End If

        ' Sums the stock column of every grid row; each partial sum is stored back in an Integer,
        ' so fractional quantities are rounded along the way.
        Dim totPiani As Integer
        totPiani = 0
        For readfields = 0 To DataGridView1.Rows.Count - 1
            totPiani = totPiani + DataGridView1.Rows.Item(readfields).Cells(1).Value
        Next
        ' With two or more rows the label gives the total and the row count; with one row, the
        ' total only; with none, a fixed message.
        If DataGridView1.Rows.Count > 1 Then
            Label15.Text = totPiani & " elementi trovati" & " - Divisi in " & DataGridView1.Rows.Count & " tipologie"
        ElseIf DataGridView1.Rows.Count = 1 Then
            Label15.Text = totPiani & " elemento trovato"
        Else
            Label15.Text = "Nessun elemento trovato"
        End If
        ' Reached only when no error occurred; the connections are closed so that Load and the
        ' next run find them closed and open them again.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If objConnectionbis.State = ConnectionState.Open Then objConnectionbis.Close()

errorHandler:
        ' Shows the error number and form name, then appends a line with day/month/year,
        ' hour:minute, error number and description to Error.log in the application's startup
        ' folder.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub

    ''' <summary>
    ''' Fills ComboBox1 with the warehouses in name order, their IDs in MAGAZZINO at the same
    ''' indexes, and "Tutti" last.
    ''' </summary>
    Private Sub zInventarioMagazzini_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Clearing first makes the indexes of ComboBox1 and MAGAZZINO both start from 0.
        ComboBox1.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim reader As MySqlDataReader = New MySqlCommand("SELECT ID,Nome FROM Magazzino ORDER BY Nome", objConnection).ExecuteReader
        While reader.Read()
            ' The ID is stored at Items.Count before Add, so it lands at the index the name is
            ' about to take: the first warehouse goes to MAGAZZINO(0) and ComboBox1 item 0.
            ' MAGAZZINO holds indexes 0 to 50000, which bounds how many warehouses can be listed.
            MAGAZZINO(ComboBox1.Items.Count) = reader.Item(0)
            ComboBox1.Items.Add(reader.Item(1))
        End While
        reader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' "Tutti" goes after every warehouse, so it has no MAGAZZINO entry; selecting it by
        ' default makes the first run cover all warehouses.
        ComboBox1.Items.Add("Tutti")
        ComboBox1.SelectedIndex = ComboBox1.Items.Count - 1
    End Sub

    ''' <summary>
    ''' riempilista adds to the rows already shown, so the list is emptied first.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        DataGridView1.Rows.Clear()
        riempilista()
    End Sub
End Class
