' Shows one employee record and two reports over a shared OLE DB connection. When the form is
' shown, the employee ID is taken from the current row of the AnagraficaDipendenti grid, that form
' is closed, and riempicampi loads the matching Dipendenti row into the text boxes. Button1 fills
' DataGridView1 with services and then products counted for that ID in StatisticheClienti over the
' DateTimePicker2–3 range. Button4 lists that ID's StatCli movements over the DateTimePicker5–4
' range in DataGridView3 and totals them by payment mode. Each method opens the shared connection
' if it is closed and closes it when done, so they run one after another, never nested.
Imports System.Data.OleDb
Imports System.IO
Public Class SchedaDipendente
    ''' <summary>
    ''' Built once when the form is created, so the data source path is whatever Principale.TextBox5
    ''' holds at that moment; later edits to that box do not reach this form.
    ''' </summary>
    Dim objConnection As OleDbConnection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' Set only in the Shown handler; if the list form was not visible, it keeps its default of 0
    ''' and every query filters on ID 0.
    ''' </summary>
    Dim ID As Integer
    ''' <summary>
    ''' Running totals per payment mode, reset at the start of each cercaSituazioneGlob call and
    ''' read afterwards to fill the total boxes.
    ''' </summary>
    Dim TOTcontanti, TOTAssegni, TOTCarta As Double


    ''' <summary>
    ''' Gives the list form back to Principale as an MDI child so the user returns to it; the Shown
    ''' handler closed it.
    ''' </summary>
    Private Sub SchedaDipendente_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        AnagraficaDipendenti.MdiParent = Principale
        AnagraficaDipendenti.Show()
    End Sub


    ''' <summary>
    ''' Loads the single Dipendenti row whose ID matches the field. With On Error, any failure jumps
    ''' to Err_verificadata, which reports it and closes whatever is still open.
    ''' </summary>
    Private Sub riempicampi()
        On Error GoTo Err_verificadata
        Dim objCommand As OleDbCommand
        Dim objDataReader As OleDbDataReader
        Dim SelectSQL As String
        Dim data As Date
        Dim data2 As Date
        Dim data3 As String


        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        SelectSQL = "SELECT * FROM Dipendenti WHERE ID=" & ID & ""
        objCommand = New OleDbCommand(SelectSQL, objConnection)
        objDataReader = objCommand.ExecuteReader()
        ' The result of Read is not checked; when no row has this ID, the Item calls below raise
        ' an error that the handler reports.
        objDataReader.Read()


        ' Columns are read by position, so the text boxes depend on the column order of
        ' Dipendenti; moving a column in the table changes which value lands in each box.
        TextBox2.Text = objDataReader.Item(2).ToString
        TextBox3.Text = objDataReader.Item(3).ToString

        ' Implicit conversion to Date; a null in this column raises an error that goes to the
        ' handler.
        data2 = objDataReader.Item(5)
        ' This builds a month-first string, for example 4/3/1990 for 3 April 1990. TryParse reads
        ' it with the invariant culture, and when it does not parse, the stored value is used
        ' unchanged.
        data3 = data2.Month & "/" & data2.Day & "/" & data2.Year
        If Date.TryParse(data3, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, data) Then
            DateTimePicker1.Value = data
        Else
            DateTimePicker1.Value = data2
        End If

        TextBox13.Text = objDataReader.Item(20).ToString
        TextBox15.Text = objDataReader.Item(24).ToString
        TextBox16.Text = objDataReader.Item(18).ToString


        TextBox22.Text = objDataReader.Item(21).ToString
        TextBox24.Text = objDataReader.Item(25).ToString
        TextBox25.Text = objDataReader.Item(19).ToString
        ' Four adjacent columns are joined with no separator between them.
        TextBox26.Text = objDataReader.Item(26).ToString & objDataReader.Item(27).ToString & objDataReader.Item(28).ToString & objDataReader.Item(29).ToString


        ' On success execution falls through to the label with Err.Number still 0, so nothing is
        ' reported.
        objDataReader.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' Reached both by falling through after success and by an error jump; Err.Number tells the two
' apart.
Err_verificadata:

        If Err.Number <> 0 Then

            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends one line per error to Error.log beside the executable, creating the file if
            ' it is missing. Err.Erl gives 0 because no line in this procedure carries a line
            ' number.
            File.AppendAllText(Application.StartupPath & "\Error.log", System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            ' The reader may still be open or never created, depending on where the error
            ' happened, hence the Nothing and IsClosed checks before closing.
            If objDataReader IsNot Nothing AndAlso Not objDataReader.IsClosed Then objDataReader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()


        Else

        End If

    End Sub
    ''' <summary>
    ''' Column 0 is hidden before On Error is set, so a failure on that line is not handled by the
    ''' label below.
    ''' </summary>
    Private Sub SchedaDipendente_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        DataGridView1.Columns(0).Visible = False
        On Error GoTo Err_verificadata

        If AnagraficaDipendenti.Visible Then
            ' The ID comes from column 0 of the list grid's current row; if no row is current,
            ' CurrentRow is Nothing and the error goes to the handler, leaving ID unchanged.
            ID = AnagraficaDipendenti.DataGridView1.Item(0, AnagraficaDipendenti.DataGridView1.CurrentRow.Index).Value
            AnagraficaDipendenti.Close()
        End If


        ' riempicampi has its own handler and reports its own errors.
        riempicampi()
Err_verificadata:

        If Err.Number <> 0 Then

            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)


        Else

        End If

    End Sub

    Private Sub SchedaDipendente_Load(sender As Object, e As EventArgs) Handles MyBase.Load


    End Sub

    Private Sub DateTimePicker2_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker2.ValueChanged
        ' Keeps the start at or before the end. Setting one picker raises the other's
        ' ValueChanged, which finds the values equal and stops. Whole values, time of day
        ' included, are compared here, unlike pickers 4 and 5.
        If DateTimePicker2.Value > DateTimePicker3.Value Then
            DateTimePicker2.Value = DateTimePicker3.Value
        End If
    End Sub

    Private Sub DateTimePicker3_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker3.ValueChanged
        If DateTimePicker3.Value < DateTimePicker2.Value Then
            DateTimePicker3.Value = DateTimePicker2.Value
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Services fill the grid first and products are appended after them, so the label counts
        ' both.
        DataGridView1.Rows.Clear()
        Riempilista()
        Label6.Text = "Elementi trovati : " & DataGridView1.RowCount
    End Sub

    Private Sub Riempilista()
        RiempilistaServizi()
        RiempilistaProdotti()

    End Sub
    ''' <summary>
    ''' Builds one grid row per distinct service ID found for this employee in the range, with the
    ''' service description and the summed quantity.
    ''' </summary>
    Private Sub RiempilistaServizi()
        Dim objCommand As OleDbCommand
        Dim objDataReader As OleDbDataReader

        Dim Checks As String = ""
        Dim SelectSQL As String

        Dim DataString1, DataSTring2 As String

        Dim DataDaTimeInt, DataAlTimeInt As DateTime
        ' The range is widened by one day on each side because the queries use strict > and <. For
        ' a start on day 10 and an end on day 12, the literals are day 9 and day 13, so a record
        ' dated day 10, 11 or 12 passes.
        DataDaTimeInt = DateTimePicker2.Value.AddDays(-1)
        DataAlTimeInt = DateTimePicker3.Value.AddDays(1)

        ' Written month first because Jet reads #...# date literals that way, for example
        ' #4/3/...# for 3 April.
        DataString1 = DataDaTimeInt.Month & "/" & DataDaTimeInt.Day & "/" & DataDaTimeInt.Year
        DataSTring2 = DataAlTimeInt.Month & "/" & DataAlTimeInt.Day & "/" & DataAlTimeInt.Year

        ' Only for Amministratore is the Checkx filter dropped; other users never see services
        ' whose Checkx is 'SI'. RiempilistaProdotti builds its queries without this filter.
        If Principale.TextBox1.Text = "Amministratore" Then
            Checks = ""
        Else
            Checks = " AND Checkx<>'SI'"
        End If

        Dim rowscount As Integer
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' The first query only counts distinct services so the grid can be given that many rows
        ' before they are filled. ID is quoted, so IDOperatore is compared as text.
        SelectSQL = "SELECT count(*) FROM (Select distinct(IDServizio) FROM StatisticheClienti WHERE IDOperatore='" & ID & "' AND IDServizio<>'' AND (DATA>#" & DataString1 & "# AND DATA<#" & DataSTring2 & "#) " & Checks & " )"
        objCommand = New OleDbCommand(SelectSQL, objConnection)
        objDataReader = objCommand.ExecuteReader()
        objDataReader.Read()
        rowscount = objDataReader.Item(0)
        objDataReader.Close()
        If rowscount > 0 Then
            ' Rows are added in one block and filled by index, with row x taking the xth distinct
            ' service read below.
            DataGridView1.Rows.Add(rowscount)
            Dim servizi(rowscount) As Integer
            Dim descrizione(rowscount) As String
            Dim quantita(rowscount) As Integer
            SelectSQL = "SELECT * FROM (Select distinct(IDServizio) FROM StatisticheClienti WHERE IDOperatore='" & ID & "' AND IDServizio<>'' AND (DATA>#" & DataString1 & "# AND DATA<#" & DataSTring2 & "#) " & Checks & " )"
            Dim objCommand2 As OleDbCommand
            Dim objDataReader2 As OleDbDataReader
            Dim objCommand3 As OleDbCommand
            Dim objDataReader3 As OleDbDataReader
            Dim objCommand4 As OleDbCommand
            Dim objDataReader4 As OleDbDataReader
            Dim src As Integer
            objCommand = New OleDbCommand(SelectSQL, objConnection)
            objDataReader = objCommand.ExecuteReader()
            For x = 0 To rowscount - 1
                objDataReader.Read()
                servizi(x) = objDataReader.Item(0)
                ' Checks that the service still exists before reading its description, so a
                ' deleted service is labelled "Servizio rimosso" instead of failing on a missing
                ' row.
                SelectSQL = "SELECT count(*) FROM Servizi WHERE ID=" & servizi(x) & ""
                objCommand4 = New OleDbCommand(SelectSQL, objConnection)
                objDataReader4 = objCommand4.ExecuteReader()
                objDataReader4.Read()
                src = objDataReader4.Item(0)
                objDataReader4.Close()
                If src > 0 Then
                    SelectSQL = "SELECT Descrizione FROM Servizi WHERE ID=" & servizi(x) & ""
                    objCommand2 = New OleDbCommand(SelectSQL, objConnection)
                    objDataReader2 = objCommand2.ExecuteReader()
                    objDataReader2.Read()
                    descrizione(x) = objDataReader2.Item(0).ToString
                    objDataReader2.Close()
                Else
                    descrizione(x) = "Servizio rimosso"
                End If


                ' Sums QTA for this service and employee over the same range and Checks filter
                ' used to find the service.
                SelectSQL = "SELECT SUM(QTA) FROM StatisticheClienti WHERE ((IDOperatore='" & ID & "' AND IDServizio='" & servizi(x) & "') AND (DATA>#" & DataString1 & "# AND DATA<#" & DataSTring2 & "#) " & Checks & " )"
                objCommand3 = New OleDbCommand(SelectSQL, objConnection)
                objDataReader3 = objCommand3.ExecuteReader()
                objDataReader3.Read()
                quantita(x) = objDataReader3.Item(0)
                objDataReader3.Close()
                ' Service descriptions go in column 2 and product descriptions in column 1, while
                ' both put the quantity in column 3.
                DataGridView1.Item(2, x).Value = descrizione(x).ToString
                DataGridView1.Item(3, x).Value = quantita(x)
            Next
            objDataReader.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub
    ''' <summary>
    ''' Does the same as RiempilistaServizi for products and the Merce table, appending its rows
    ''' after the rows already in the grid.
    ''' </summary>
    Private Sub RiempilistaProdotti()
        Dim objCommand As OleDbCommand
        Dim objDataReader As OleDbDataReader

        Dim DataString1, DataSTring2 As String

        Dim DataDaTimeInt, DataAlTimeInt As DateTime
        DataDaTimeInt = DateTimePicker2.Value.AddDays(-1)
        DataAlTimeInt = DateTimePicker3.Value.AddDays(1)

        DataString1 = DataDaTimeInt.Month & "/" & DataDaTimeInt.Day & "/" & DataDaTimeInt.Year
        DataSTring2 = DataAlTimeInt.Month & "/" & DataAlTimeInt.Day & "/" & DataAlTimeInt.Year


        Dim rowscount As Integer
        ' Rows already in the grid before products are added; with 3 service rows, product 0 is
        ' written to row 3.
        Dim OldROWSCOUNT As Integer = DataGridView1.RowCount
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim SelectSQL As String
        SelectSQL = "SELECT count(*) FROM (Select distinct(IDProdotto) FROM StatisticheClienti WHERE IDOperatore='" & ID & "' AND IDProdotto<>'' AND (DATA>#" & DataString1 & "# AND DATA<#" & DataSTring2 & "#))"
        objCommand = New OleDbCommand(SelectSQL, objConnection)
        objDataReader = objCommand.ExecuteReader()
        objDataReader.Read()
        rowscount = objDataReader.Item(0)
        objDataReader.Close()
        If rowscount > 0 Then
            DataGridView1.Rows.Add(rowscount)
            Dim prodotti(rowscount) As Integer
            Dim descrizione(rowscount) As String
            Dim quantita(rowscount) As Integer
            SelectSQL = "SELECT * FROM (Select distinct(IDProdotto) FROM StatisticheClienti WHERE IDOperatore='" & ID & "' AND IDProdotto<>'' AND (DATA>#" & DataString1 & "# AND DATA<#" & DataSTring2 & "#))"
            Dim objCommand2 As OleDbCommand
            Dim objDataReader2 As OleDbDataReader
            Dim objCommand3 As OleDbCommand
            Dim objDataReader3 As OleDbDataReader
            objCommand = New OleDbCommand(SelectSQL, objConnection)
            objDataReader = objCommand.ExecuteReader()
            For x = 0 To rowscount - 1
                objDataReader.Read()
                prodotti(x) = objDataReader.Item(0)
                SelectSQL = "SELECT Campo1 FROM Merce WHERE ID=" & prodotti(x) & ""
                objCommand2 = New OleDbCommand(SelectSQL, objConnection)
                objDataReader2 = objCommand2.ExecuteReader()
                ' Here the Read result decides between the description and "Prodotto rimosso",
                ' with no separate count query.
                If objDataReader2.Read() Then
                    descrizione(x) = objDataReader2.Item(0).ToString
                Else
                    descrizione(x) = "Prodotto rimosso"
                End If
                objDataReader2.Close()
                SelectSQL = "SELECT SUM(QTA) FROM StatisticheClienti WHERE ((IDOperatore='" & ID & "' AND IDProdotto='" & prodotti(x) & "') AND (DATA>#" & DataString1 & "# AND DATA<#" & DataSTring2 & "#))"
                objCommand3 = New OleDbCommand(SelectSQL, objConnection)
                objDataReader3 = objCommand3.ExecuteReader()
                objDataReader3.Read()
                quantita(x) = objDataReader3.Item(0)
                objDataReader3.Close()
                DataGridView1.Item(1, OldROWSCOUNT + x).Value = descrizione(x).ToString
                DataGridView1.Item(3, OldROWSCOUNT + x).Value = quantita(x)
            Next
            objDataReader.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub
    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click

    End Sub

    Private Sub Label4_Click(sender As Object, e As EventArgs) Handles Label4.Click

    End Sub

    Private Sub Label6_Click(sender As Object, e As EventArgs) Handles Label6.Click

    End Sub

    Private Sub DateTimePicker5_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker5.ValueChanged
        ' Keeps DateTimePicker5, the start, at or before DateTimePicker4, the end, comparing only
        ' the date part, so two values on the same day are accepted whatever their times.
        If DateTimePicker5.Value.Date > DateTimePicker4.Value.Date Then
            DateTimePicker5.Value = DateTimePicker4.Value
        End If
    End Sub

    Private Sub DateTimePicker4_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker4.ValueChanged
        If DateTimePicker4.Value.Date > DateTimePicker5.Value.Date Then
            DateTimePicker4.Value = DateTimePicker5.Value
        End If
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        DataGridView3.Rows.Clear()
        cercaSituazioneGlob()
    End Sub
    ''' <summary>
    ''' Lists StatCli movements for this employee in the range, one per grid row, and adds each
    ''' amount to the total for its payment mode.
    ''' </summary>
    Private Sub cercaSituazioneGlob()
        TOTcontanti = 0
        TOTAssegni = 0
        TOTCarta = 0
        Dim objCommand As OleDbCommand
        Dim objDataReader As OleDbDataReader
        Dim DataString1, DataSTring2 As String

        Dim DataDaTimeInt, DataAlTimeInt As DateTime
        ' Unlike the service and product lists, this range is not widened, because the queries
        ' below use >= and <=.
        DataDaTimeInt = DateTimePicker5.Value
        DataAlTimeInt = DateTimePicker4.Value

        DataString1 = DataDaTimeInt.Month & "/" & DataDaTimeInt.Day & "/" & DataDaTimeInt.Year
        DataSTring2 = DataAlTimeInt.Month & "/" & DataAlTimeInt.Day & "/" & DataAlTimeInt.Year

        Dim SelectSQL As String
        SelectSQL = ""
        Dim rowscount As Integer


        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        ' Users other than Amministratore see only rows with CH='S'; the count query and the row
        ' query use the same filter so the counts match.
        If Principale.TextBox1.Text = "Amministratore" Then
            SelectSQL = "SELECT count(*) FROM StatCli WHERE DATA>=#" & DataString1 & "# AND DATA<=#" & DataSTring2 & "# AND IDDipendente=" & ID
        Else
            SelectSQL = "SELECT count(*) FROM StatCli WHERE DATA>=#" & DataString1 & "# AND DATA<=#" & DataSTring2 & "# AND CH='S' AND IDDipendente=" & ID
        End If

        objCommand = New OleDbCommand(SelectSQL, objConnection)
        objDataReader = objCommand.ExecuteReader()
        objDataReader.Read()
        rowscount = objDataReader.Item(0)
        objDataReader.Close()
        If rowscount > 0 Then
            DataGridView3.Rows.Add(rowscount)
            If Principale.TextBox1.Text = "Amministratore" Then
                SelectSQL = "SELECT * FROM StatCli WHERE DATA>=#" & DataString1 & "# AND DATA<=#" & DataSTring2 & "# AND IDDipendente=" & ID
            Else
                SelectSQL = "SELECT * FROM StatCli WHERE DATA>=#" & DataString1 & "# AND DATA<=#" & DataSTring2 & "# AND CH='S' AND IDDipendente=" & ID
            End If
            objCommand = New OleDbCommand(SelectSQL, objConnection)
            objDataReader = objCommand.ExecuteReader()
            For j = 0 To rowscount - 1
                objDataReader.Read()
                ' Rows whose column 8 is "N" are drawn in blue.
                If objDataReader.Item(8).ToString = "N" Then DataGridView3.Rows(j).DefaultCellStyle.ForeColor = Color.Blue
                DataGridView3.Item(0, j).Value = objDataReader.Item(0) ' ID MOVIMENTO DELLA TABELLA STATCLI
                DataGridView3.Item(1, j).Value = objDataReader.Item(5) & " / " & objDataReader.Item(6) 'DATA E ORA
                DataGridView3.Item(2, j).Value = objDataReader.Item(7) 'QTA
                DataGridView3.Item(3, j).Value = objDataReader.Item(3) ' PRODOTTO
                ' The amount is column 4 times the quantity, rounded to 2 decimals; for example
                ' 12.5 × 3 gives 37.5.
                DataGridView3.Item(4, j).Value = Math.Round((objDataReader.Item(4) * objDataReader.Item(7)), 2) 'IMPORTO
                DataGridView3.Item(5, j).Value = objDataReader.Item(11) 'CLIENTE
                DataGridView3.Item(6, j).Value = objDataReader.Item(9) 'Modalita Pagamento
                ' Payment modes are matched on exact text; a row with any other mode appears in
                ' the grid but adds to no total. Totals add the rounded value stored in the grid
                ' cell.
                Select Case objDataReader.Item(9).ToString
                    Case "Contanti"
                        TOTcontanti += DataGridView3.Item(4, j).Value
                    Case "Assegni"
                        TOTAssegni += DataGridView3.Item(4, j).Value
                    Case "Carta"
                        TOTCarta += DataGridView3.Item(4, j).Value
                End Select

            Next
            objDataReader.Close()
        End If
        ' The totals are written after every search, so a search with no rows shows zero.
        TextBox1.Text = TOTcontanti
        TextBox8.Text = TOTAssegni
        TextBox7.Text = TOTCarta
        ' The grand total is the sum of the three mode totals, so rows with other payment modes
        ' are left out of it as well.
        TextBox17.Text = TOTcontanti + TOTAssegni + TOTCarta
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub
End Class
