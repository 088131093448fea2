' Lists rentals from a MySQL database in DataGridView3 and lets the user pick a client from
' DataGridView1. riempilistaNoleggio builds a WHERE clause from the filter check boxes and combo
' boxes and counts the matching Noleggio rows. It then reads that many rows and looks up product,
' client and point names for each one on objConnection2, because the main reader keeps
' objConnection busy. For each rental it computes the consumed time and the price, and it writes
' counts and totals into TextBox22 to TextBox26. Clicking a row of DataGridView1 asks for
' confirmation, and SelezionaCliente then copies that row's client fields into the form's text
' boxes.
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class zNoleggio
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checked alone, CheckBox9 limits the list to Concluso=1. See the four-way choice in
    ''' riempilistaNoleggio.
    ''' </summary>
    Friend WithEvents CheckBox9 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Checked alone, CheckBox8 limits the list to Concluso=0. When CheckBox9 is also checked, no
    ''' Concluso filter is applied.
    ''' </summary>
    Friend WithEvents CheckBox8 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' TextBox22 to TextBox26 are outputs of riempilistaNoleggio: row count, rows whose column 6 is
    ''' 1, the other rows, then PrezzoTotale in TextBox25 and PrezzoTotaleCapienze in TextBox26.
    ''' </summary>
    Friend WithEvents TextBox26 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox25 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox24 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' When checked and ComboBox6 holds a number, rentals are filtered by BloccoNoleggio equal to
    ''' that number. A non-numeric value leaves this filter off without any message.
    ''' </summary>
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' When checked, rentals are limited to the product in ComboBox4, matched through every
    ''' NoleggioProdottiPerStorico row recorded for that product.
    ''' </summary>
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' When checked, rentals are limited to the client ID typed or chosen in ComboBox3.
    ''' </summary>
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Filled by riempilistaNoleggio, which addresses cells 0 to 26 by position, so the grid's
    ''' column order must match those indexes.
    ''' </summary>
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' TextBox3 and TextBox6 are emptied on every client selection made through SelezionaCliente.
    ''' </summary>
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' TextBox8, TextBox2, TextBox1 and TextBox11 receive the selected client's ID, joined name,
    ''' column 4 and column 7 from DataGridView1.
    ''' </summary>
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Rebuilds DataGridView3 from scratch. It runs a count query, then a full query with the same
    ''' WHERE clause, and calls Read exactly the counted number of times. Any runtime error jumps to
    ''' Error_Handler, which leaves the rows already added in place and skips the summary boxes.
    ''' </summary>
    Private Sub riempilistaNoleggio()
        On Error GoTo Error_Handler
        DataGridView3.Rows.Clear()
        ' Used as a flag: it becomes 1 once any row has a nonzero column 1, and it decides whether
        ' grid column 1 is shown.
        Dim SommaCariche As Integer
        Dim myCommand As MySqlCommand
        Dim AperteCont As Integer = 0
        Dim PrezzoTotale As Double
        Dim myReader As MySqlDataReader
        Dim FiltroProdotto As String
        Dim FiltroCliente As String
        Dim FiltroData As String
        Dim FiltroConclusi As String
        Dim ContClose As Integer = 0
        Dim NumRows As Integer
        Dim PrezzoTotaleCapienze As Double
        Dim Attrib As String
        Dim AttribProdotto As String
        ' Set for each row from column 17 and read when that row's price is added to one of the
        ' two totals.
        Dim SiOra As Integer = 0

        PrezzoTotaleCapienze = 0
        PrezzoTotale = 0
        SommaCariche = 0
        ' Each filter defaults to the literal 1, which MySQL treats as true, so the four fragments
        ' can always be joined with AND even when a filter is off. FiltroData is never changed
        ' below and stays 1.
        FiltroProdotto = "1"
        FiltroCliente = "1"
        FiltroData = "1"
        FiltroConclusi = "1"

        ' Column 8 shows the concluded flag. It is hidden when exactly one of CheckBox8 and
        ' CheckBox9 is checked, because every listed row would then show the same value.
        DataGridView3.Columns(8).Visible = True

        If CheckBox8.Checked = True And CheckBox9.Checked = False Then
            FiltroConclusi = "Concluso=0"
            DataGridView3.Columns(8).Visible = False
        End If

        If CheckBox8.Checked = False And CheckBox9.Checked = True Then
            FiltroConclusi = "Concluso=1"
            DataGridView3.Columns(8).Visible = False
        End If

        ' With both boxes unchecked the filter becomes Concluso=2. With both checked none of the
        ' three branches runs, FiltroConclusi stays 1 and every rental is listed.
        If CheckBox8.Checked = False And CheckBox9.Checked = False Then
            FiltroConclusi = "Concluso=2"
            DataGridView3.Columns(8).Visible = True
        End If

        If CheckBox4.Checked = True Then 'Pass CheckBox4
            ' @BloccoNoleggio is added to both commands below in every case, but it only appears
            ' in the SQL when this branch runs.
            If IsNumeric(ComboBox6.Text) Then
                FiltroProdotto = "BloccoNoleggio=@BloccoNoleggio"
            End If
        End If

        AttribProdotto = ""
        If CheckBox2.Checked = True Then 'Pass CheckBox2
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            AttribProdotto = " ("

            ' Counts the matching rows first, so that the loop below knows how many times to call
            ' Read on the second reader.
            Attrib = "SELECT count(*) FROM NoleggioProdottiPerStorico WHERE IDProdotto=@IDProdotto"
            Dim myCommandAttrib As MySqlCommand = New MySqlCommand(Attrib, objConnection)
            myCommandAttrib.Parameters.AddWithValue("@IDProdotto", ComboBox4.Text)
            Dim myReaderAttrib As MySqlDataReader
            myReaderAttrib = myCommandAttrib.ExecuteReader
            myReaderAttrib.Read()
            Dim NumRowsAttrib As Integer = myReaderAttrib(0)
            myReaderAttrib.Close()

            If NumRowsAttrib > 0 Then
                Attrib = "SELECT * FROM NoleggioProdottiPerStorico WHERE IDProdotto=@IDProdotto"
                Dim myCommandAttrib2 As MySqlCommand = New MySqlCommand(Attrib, objConnection)
                myCommandAttrib2.Parameters.AddWithValue("@IDProdotto", ComboBox4.Text)
                Dim myReaderAttrib2 As MySqlDataReader
                myReaderAttrib2 = myCommandAttrib2.ExecuteReader
                ' Builds an OR chain from column 0 of each row. Example: two rows with IDs 7 and 9
                ' give " (IDProdotto=7 OR IDProdotto=9 OR ) " once the closing parenthesis is
                ' appended.
                For i As Integer = 0 To NumRowsAttrib - 1
                    myReaderAttrib2.Read()
                    AttribProdotto &= "IDProdotto=" & myReaderAttrib2(0) & " OR "
                Next
                AttribProdotto = AttribProdotto + ") "
            Else
                ' A product never rented matches no rental.
                AttribProdotto = AttribProdotto + "False) "
            End If
            ' Removing the trailing " OR " turns the example into " (IDProdotto=7 OR IDProdotto=9)
            ' ". The " (False) " string has no such tail and passes through unchanged.
            FiltroProdotto = AttribProdotto.Replace(" OR ) ", ") ")

            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        End If

        If CheckBox1.Checked = True Then 'Pass CheckBox1
            FiltroCliente = "IDCliente=@IDCliente"
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' The count fixes NumRows, which drives the row loop, so the SELECT * below must use the
        ' very same WHERE clause.
        Dim myQuery As String = "SELECT Count(*) FROM Noleggio WHERE " + FiltroProdotto + " AND " + FiltroCliente + " AND " + FiltroData + " AND " + FiltroConclusi
        myCommand = New MySqlCommand(myQuery, objConnection)
        ' Both parameters are supplied whether or not their placeholders occur in the assembled
        ' filters.
        myCommand.Parameters.AddWithValue("@BloccoNoleggio", ComboBox6.Text)
        myCommand.Parameters.AddWithValue("@IDCliente", ComboBox3.Text)
        myReader = myCommand.ExecuteReader
        myReader.Read()
        NumRows = myReader(0)
        myReader.Close()
        If NumRows > 0 Then 'Pass Popolo Datagrid
            myQuery = "SELECT * FROM Noleggio WHERE " + FiltroProdotto + " AND " + FiltroCliente + " AND " + FiltroData + " AND " + FiltroConclusi
            Dim myCommand1 As MySqlCommand = New MySqlCommand(myQuery, objConnection)
            myCommand1.Parameters.AddWithValue("@BloccoNoleggio", ComboBox6.Text)
            myCommand1.Parameters.AddWithValue("@IDCliente", ComboBox3.Text)
            Dim myReader1 As MySqlDataReader
            myReader1 = myCommand1.ExecuteReader
            Dim Cont As Integer
            ' Rows are read by position. Every Cells index and reader column index below is tied
            ' to the column order of the Noleggio table and of the grid.
            For Cont = 0 To NumRows - 1
                myReader1.Read()
                DataGridView3.Rows.Add(1) 'numero righe 1
                DataGridView3.Rows(Cont).Cells(0).Value = myReader1(0) 'ID
                DataGridView3.Rows(Cont).Cells(1).Value = myReader1(1).ToString
                ' Any row with a nonzero column 1 makes grid column 1 visible after the loop.
                ' Otherwise the column is hidden.
                If myReader1(1) <> 0 Then
                    SommaCariche = 1
                End If
                DataGridView3.Rows(Cont).Cells(2).Value = myReader1(2).ToString
                DataGridView3.Rows(Cont).Cells(3).Value = myReader1(3).ToString
                DataGridView3.Rows(Cont).Cells(4).Value = myReader1(4).ToString 'ID Cliente
                ' The lookups use objConnection2 because myReader1 still holds objConnection. Each
                ' lookup reads only the first matching row.
                If objConnection2.State = ConnectionState.Closed Then
                    objConnection2.Open()
                End If
                ' Column 3 of the rental is the ID of a NoleggioProdottiPerStorico row, and column
                ' 1 of that row gives the displayed product name.
                myQuery = "SELECT * FROM NoleggioProdottiPerStorico WHERE ID=" & myReader1(3)
                Dim myCommand0 As MySqlCommand = New MySqlCommand(myQuery, objConnection2)
                Dim myReader0 As MySqlDataReader
                myReader0 = myCommand0.ExecuteReader
                myReader0.Read()
                DataGridView3.Rows(Cont).Cells(5).Value = myReader0(1).ToString 'NomeProdotto
                myReader0.Close()
                ' Column 4 is the client ID. Columns 1 to 3 of Anagrafica are joined with spaces
                ' to form the displayed name.
                myQuery = "SELECT * FROM Anagrafica WHERE ID=" & myReader1(4)
                Dim myCommand4 As MySqlCommand = New MySqlCommand(myQuery, objConnection2)
                Dim myReader4 As MySqlDataReader
                myReader4 = myCommand4.ExecuteReader
                myReader4.Read()
                DataGridView3.Rows(Cont).Cells(6).Value = myReader4(1).ToString + " " + myReader4(2).ToString + " " + myReader4(3).ToString 'NomeCliente
                myReader4.Close()
                DataGridView3.Rows(Cont).Cells(7).Value = myReader1(5).ToString
                ' A column 6 equal to 1 shows SI and counts into AperteCont, and any other value
                ' shows NO and counts into ContClose. The SI text in cell 8 is tested again below
                ' to choose the rental's end time.
                If myReader1(6) = 1 Then
                    DataGridView3.Rows(Cont).Cells(8).Value = "SI"
                    AperteCont = AperteCont + 1
                Else
                    DataGridView3.Rows(Cont).Cells(8).Value = "NO"
                    ContClose = ContClose + 1
                End If
                DataGridView3.Rows(Cont).Cells(9).Value = myReader1(7).ToString
                DataGridView3.Rows(Cont).Cells(10).Value = myReader1(8).ToString
                DataGridView3.Rows(Cont).Cells(11).Value = myReader1(9).ToString
                DataGridView3.Rows(Cont).Cells(12).Value = myReader1(10).ToString
                ' The date part is the first 10 characters of column 11 as a string. The hour and
                ' minute come from columns 19 and 20.
                DataGridView3.Rows(Cont).Cells(13).Value = myReader1(11).ToString.Substring(0, 10) + " - " + myReader1(19).ToString + ":" + myReader1(20).ToString 'Data Apertura - Ora Apertura
                ' The opening point is looked up in NoleggioPuntiPerStorico by column 9, while the
                ' closing point below comes from NoleggioPunti by column 10.
                myQuery = "SELECT * FROM NoleggioPuntiPerStorico WHERE ID=" & myReader1(9)
                Dim myCommand5 As MySqlCommand = New MySqlCommand(myQuery, objConnection2)
                Dim myReader5 As MySqlDataReader
                myReader5 = myCommand5.ExecuteReader
                myReader5.Read()
                DataGridView3.Rows(Cont).Cells(14).Value = myReader5(1).ToString 'Codice punto di apertura
                myReader5.Close()
                ' A closing date of 01/01/1900 marks a rental that has not been closed yet, and it
                ' is shown as dashes.
                If myReader1(12) = "01/01/1900" Then
                    DataGridView3.Rows(Cont).Cells(15).Value = "--/--/----" 'Data Chiusura - Ora Chiusura
                Else
                    DataGridView3.Rows(Cont).Cells(15).Value = myReader1(12).ToString.Substring(0, 10) + " - " + myReader1(21).ToString + ":" + myReader1(22).ToString
                End If
                ' A zero in column 10 means no closing point is recorded, so the lookup is
                ' skipped.
                If myReader1(10) <> 0 Then
                    ' Concludi and Modifica store the NoleggioPunti ID of the return point.
                    myQuery = "SELECT * FROM NoleggioPunti WHERE ID=" & myReader1(10)
                    Dim myCommand51 As MySqlCommand = New MySqlCommand(myQuery, objConnection2)
                    Dim myReader51 As MySqlDataReader
                    myReader51 = myCommand51.ExecuteReader
                    myReader51.Read()
                    DataGridView3.Rows(Cont).Cells(16).Value = myReader51(1).ToString 'Codice punto di Chisura
                    myReader51.Close()
                Else
                    DataGridView3.Rows(Cont).Cells(16).Value = "---" 'Codice punto di Chisura
                End If
                ' objConnection2 is closed after every row and reopened at the start of the next
                ' one.
                If objConnection2.State = ConnectionState.Open Then
                    objConnection2.Close()
                End If
                DataGridView3.Rows(Cont).Cells(17).Value = myReader1(13).ToString
                DataGridView3.Rows(Cont).Cells(18).Value = myReader1(14).ToString
                DataGridView3.Rows(Cont).Cells(19).Value = myReader1(15).ToString 'Misura
                DataGridView3.Rows(Cont).Cells(20).Value = myReader1(16).ToString
                'controllo se modalità oraria
                If myReader1(17) = 0 Then
                    DataGridView3.Rows(Cont).Cells(21).Value = "NO"
                    SiOra = 0
                Else
                    DataGridView3.Rows(Cont).Cells(21).Value = "SI"
                    SiOra = 1
                End If
                DataGridView3.Rows(Cont).Cells(25).Value = myReader1(24)
                DataGridView3.Rows(Cont).Cells(26).Value = myReader1(25)
                Dim TempoConsumato As Double = 0
                Dim Preso As Double = 0
                ' Column 15 is the billing unit and column 16 the amount applied per elapsed unit.
                ' An unit not listed here leaves TempoConsumato at 0, so the row costs only its
                ' column 23 amount.
                Select Case myReader1(15).ToString
                    Case "Minuto"
                        Dim TData1 As Integer = 0
                        Dim TData2 As Integer = 0
                        ' For a row marked SI, the end is the closing date with hour and minute
                        ' from columns 21 and 22. For any other row the end is the current time.
                        If DataGridView3.Rows(Cont).Cells(8).Value = "SI" Then 'Pass Chiusura non = 0 preso tempoConsumo(prodotto chiuso)
                            Dim DataApertura As DateTime = CDate(myReader1(12).ToString.Substring(0, 10) + " " + myReader1(21).ToString + ":" + myReader1(22).ToString)
                            TData1 = TData1 + DataApertura.Minute
                            TData1 = TData1 + DataApertura.Hour * 60
                            ' Each timestamp becomes a count of minutes in which a month is 30
                            ' days and a year 365 days. Differences across month or year
                            ' boundaries therefore follow this approximation rather than the
                            ' calendar.
                            TData1 = TData1 + DataApertura.Date.Day * 24 * 60
                            TData1 = TData1 + DataApertura.Date.Month * 30 * 24 * 60
                            TData1 = TData1 + DataApertura.Date.Year * 365 * 24 * 60
                        Else
                            TData1 = TData1 + System.DateTime.Now.Minute
                            TData1 = TData1 + System.DateTime.Now.Hour * 60
                            TData1 = TData1 + System.DateTime.Now.Date.Day * 24 * 60
                            TData1 = TData1 + System.DateTime.Now.Date.Month * 30 * 24 * 60
                            TData1 = TData1 + System.DateTime.Now.Date.Year * 365 * 24 * 60
                        End If

                        Dim DataApertura2 As DateTime = CDate(myReader1(11).ToString.Substring(0, 10) + " " + myReader1(19).ToString + ":" + myReader1(20).ToString)
                        TData2 = TData2 + DataApertura2.Minute
                        TData2 = TData2 + DataApertura2.Hour * 60
                        TData2 = TData2 + DataApertura2.Date.Day * 24 * 60
                        TData2 = TData2 + DataApertura2.Date.Month * 30 * 24 * 60
                        TData2 = TData2 + DataApertura2.Date.Year * 365 * 24 * 60
                        ' The +1 counts the starting minute as well. Example: opened at 10:00 and
                        ' now 10:45 on the same day gives (45 + 1) × column 16, which is 46 when
                        ' column 16 is 1.
                        TempoConsumato = Math.Round((TData1 - TData2 + 1) * myReader1(16), 2)

                    Case "Ora"
                        Dim TData1 As Integer = 0
                        Dim TData2 As Integer = 0
                        If DataGridView3.Rows(Cont).Cells(8).Value = "SI" Then 'Pass Chiusura non = 0 preso tempoConsumo(prodotto chiuso)
                            Dim DataApertura As DateTime = CDate(myReader1(12).ToString.Substring(0, 10) + " " + myReader1(21).ToString + ":" + myReader1(22).ToString)
                            ' Minutes are ignored in this unit. Example: opened at 9:50 and closed
                            ' at 11:10 on the same day gives 11 − 9 + 1 = 3 hours.
                            TData1 = TData1 + DataApertura.Hour
                            TData1 = TData1 + DataApertura.Date.Day * 24
                            TData1 = TData1 + DataApertura.Date.Month * 30 * 24
                            TData1 = TData1 + DataApertura.Date.Year * 365 * 24
                        Else
                            TData1 = TData1 + System.DateTime.Now.Hour
                            TData1 = TData1 + System.DateTime.Now.Date.Day * 24
                            TData1 = TData1 + System.DateTime.Now.Date.Month * 30 * 24
                            TData1 = TData1 + System.DateTime.Now.Date.Year * 365 * 24
                        End If

                        Dim DataApertura2 As DateTime = CDate(myReader1(11).ToString.Substring(0, 10) + " " + myReader1(19).ToString + ":" + myReader1(20).ToString)
                        TData2 = TData2 + DataApertura2.Hour
                        TData2 = TData2 + DataApertura2.Date.Day * 24
                        TData2 = TData2 + DataApertura2.Date.Month * 30 * 24
                        TData2 = TData2 + DataApertura2.Date.Year * 365 * 24
                        TempoConsumato = Math.Round((TData1 - TData2 + 1) * myReader1(16), 2)

                    Case "Giorno"
                        If DataGridView3.Rows(Cont).Cells(8).Value = "SI" Then 'Pass Chiusura non = 0 preso tempoConsumo(prodotto chiuso)
                            Dim DataUscita As DateTime = CDate(myReader1(12).ToString.Substring(0, 10) + " " + myReader1(21).ToString + ":" + myReader1(22).ToString)
                            ' Only the date parts are subtracted, so a rental opened and closed on
                            ' the same day counts as 1 day.
                            Dim DateResult = DataUscita.Date.Subtract(CDate(myReader1(11).ToString.Substring(0, 10)))
                            TempoConsumato = Math.Round((DateResult.Days + 1) * myReader1(16), 2)
                        Else
                            Dim DateResult = System.DateTime.Today.Date.Subtract(CDate(myReader1(11).ToString.Substring(0, 10)))
                            TempoConsumato = Math.Round((DateResult.Days + 1) * myReader1(16), 2)
                        End If

                    Case "Mese"
                        If DataGridView3.Rows(Cont).Cells(8).Value = "SI" Then 'Pass Chiusura non = 0 preso tempoConsumo(prodotto chiuso)
                            Dim DataUscita As DateTime = CDate(myReader1(12).ToString.Substring(0, 10) + " " + myReader1(21).ToString + ":" + myReader1(22).ToString)
                            Dim DateResult = DataUscita.Date.Subtract(CDate(myReader1(11).ToString.Substring(0, 10)))
                            ' The / operator divides as Double, so months are fractional. Example:
                            ' 45 days gives 45 / 30 + 1 = 2.5, multiplied by column 16.
                            TempoConsumato = Math.Round(((DateResult.Days / 30) + 1) * myReader1(16), 2)
                        Else
                            Dim DateResult = System.DateTime.Today.Date.Subtract(CDate(myReader1(11).ToString.Substring(0, 10)))
                            TempoConsumato = Math.Round(((DateResult.Days / 30) + 1) * myReader1(16), 2)
                        End If

                    Case "Anno"
                        If DataGridView3.Rows(Cont).Cells(8).Value = "SI" Then 'Pass Chiusura non = 0 preso tempoConsumo(prodotto chiuso)
                            Dim DataUscita As DateTime = CDate(myReader1(12).ToString.Substring(0, 10) + " " + myReader1(21).ToString + ":" + myReader1(22).ToString)
                            Dim DateResult = DataUscita.Date.Subtract(CDate(myReader1(11).ToString.Substring(0, 10)))
                            ' The same rule applies with a 365-day year. Example: 73 days gives
                            ' 0.2 + 1 = 1.2 before multiplying by column 16.
                            TempoConsumato = Math.Round(((DateResult.Days / 365) + 1) * myReader1(16), 2)
                        Else
                            Dim DateResult = System.DateTime.Today.Date.Subtract(CDate(myReader1(11).ToString.Substring(0, 10)))
                            TempoConsumato = Math.Round(((DateResult.Days / 365) + 1) * myReader1(16), 2)
                        End If

                End Select
                ' Cell 22 is the time cost: consumed units multiplied by column 5 and rounded to
                ' two decimals.
                DataGridView3.Rows(Cont).Cells(22).Value = Math.Round(TempoConsumato * myReader1(5), 2)
                ' Column 23 is added on top of the time cost, and the sum is rounded again before
                ' it goes into a total.
                Preso = CDbl(myReader1(23))
                DataGridView3.Rows(Cont).Cells(23).Value = Preso 'Preso
                ' SiOra comes from column 17. Rows without hourly mode add to PrezzoTotale, and
                ' the others add to PrezzoTotaleCapienze.
                If SiOra = 0 Then
                    PrezzoTotale = PrezzoTotale + Math.Round(((TempoConsumato * myReader1(5)) + Preso), 2)
                Else
                    PrezzoTotaleCapienze = PrezzoTotaleCapienze + Math.Round(((TempoConsumato * myReader1(5)) + Preso), 2)
                End If
                DataGridView3.Rows(Cont).Cells(24).Value = myReader1(18).ToString
            Next
            myReader1.Close()
            If SommaCariche = 1 Then
                DataGridView3.Columns(1).Visible = True
            Else
                DataGridView3.Columns(1).Visible = False
            End If
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' The summary boxes are written only when execution reaches this point without an error.
        TextBox22.Text = DataGridView3.RowCount
        TextBox23.Text = AperteCont 'numero aperte
        TextBox24.Text = ContClose 'numero chiusi
        TextBox25.Text = PrezzoTotale
        TextBox26.Text = PrezzoTotaleCapienze
' Reached either by falling through after success, when Err.Number is 0 and nothing happens, or by
' a jump from any failing statement above.
Error_Handler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Str(Err.Number) + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends one line to Error.log in the application's startup folder. The line holds
            ' the date, time, error number, Err.Erl, form name and error description.
            File.AppendAllText(Application.StartupPath + "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
        End If
    End Sub


    ''' <summary>
    ''' Marking every key press as handled stops typed characters from entering the combo box text,
    ''' so the value can only be picked from the list.
    ''' </summary>
    Private Sub ComboBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox5.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
    End Sub

    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        ' Column 0 of the current row is shown as the client ID. Only a Yes answer copies the row
        ' through SelezionaCliente.
        If MsgBox("Selezionare il Cliente ID:" & DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            SelezionaCliente()
        End If
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
    End Sub

    ''' <summary>
    ''' Reads the current row of DataGridView1 by fixed column positions. Columns 1 to 3 are joined
    ''' with spaces into TextBox2.
    ''' </summary>
    Private Sub SelezionaCliente()
        TextBox8.Text = DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value
        TextBox2.Text = DataGridView1.Item(1, DataGridView1.CurrentRow.Index).Value & " " & DataGridView1.Item(2, DataGridView1.CurrentRow.Index).Value & " " & DataGridView1.Item(3, DataGridView1.CurrentRow.Index).Value
        TextBox1.Text = DataGridView1.Item(4, DataGridView1.CurrentRow.Index).Value
        TextBox11.Text = DataGridView1.Item(7, DataGridView1.CurrentRow.Index).Value
        TextBox3.Text = ""
        TextBox6.Text = ""
    End Sub


End Class
