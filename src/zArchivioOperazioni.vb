' Shows, in a grid, the operations stored in the MySQL table Operazioni for the day chosen in
' DateTimePicker1. Mostra does the work and runs when the form loads, when Button1 is clicked and
' whenever the date changes. It opens the shared connection, counts the day's rows, adds that many
' grid rows, then reads the records in ID order into them and closes the connection again. Any
' error is shown in a message box and appended to Error.log in the application's startup folder.
Imports MySql.Data.MySqlClient

Public Class zArchivioOperazioni


    Dim objConnectionLOC As New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;" & _
       "Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")

    ''' <summary>
    ''' The connection string is read from Principale's text boxes once, when this form is created,
    ''' so later edits there don't reach an already created form.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" & _
          Principale.TextBoxiIndirizzo.Text & ";Database=" & _
          Principale.TextBoxiDatabase.Text & ";User=" _
          & Principale.TextBoxiUser.Text & ";Password=" _
          & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

    Dim objDataSet As DataSet   ' will contain the tables
    Dim objDataView As DataView ' will contain the view of the table
    Dim objCurrencyManager As CurrencyManager


    Private Sub zArchivioOperazioni_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Call Mostra()


    End Sub

    ''' <summary>
    ''' Marking each key press as handled keeps typed characters out of the control.
    ''' </summary>
    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        e.Handled = True

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Call Mostra()

    End Sub
    Private Sub Mostra()

        ' Any failure below jumps to ErrorRoutine, which closes the connection before reporting.
        On Error GoTo ErrorRoutine

        Dim DatoData As Date
        Dim giorno, mese, anno As Integer


        Dim DatoOrarioA As Date
        Dim DatoOperazione As String
        Dim DatoUtente As Integer

        '' STAMPO ARCHIVIO OPERAZIONI PER LA DATA SELEZIONATA

        Dim SommaOperazioni As Integer
        Dim objCommandOperazioni As MySqlCommand
        Dim objReaderOperazioni As MySqlDataReader


        Dim objCommand7 As New MySqlCommand
        '' apro connessione 

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        objCommand7.Connection = objConnection


        Dim DatoData4 As Date
        Dim giorno4, mese4, anno4 As Integer

        Dim sql4, filtro4, sql7 As String
        Dim objCommand4, objCommand7B As MySqlCommand
        Dim objReader4 As MySqlDataReader
        Dim y4 As Integer

        ' Cleared before querying so a date with no operations leaves an empty grid rather than
        ' the previous day's rows.
        DataGridView1.Rows.Clear()

        '' TROVO LA E RISAGO INFORMAZIONI DATA SELEZIONATA
        DatoData4 = DateTimePicker1.Value.Date
        giorno4 = DatoData4.Day
        mese4 = DatoData4.Month
        anno4 = DatoData4.Year

        '' CREO FILTRO PER LA DATA SCELTA

        filtro4 = "SELECT count(*) FROM Operazioni WHERE Data='" & Principale.DataMySql(DatoData4, "D") & "'"
        ' The count is read first so the grid rows can be added in one call and the read loop
        ' knows how many records to take; count(*) always returns a single row.
        objCommand4 = New MySqlCommand(filtro4, objConnection)
        objReader4 = objCommand4.ExecuteReader()

        objReader4.Read()

        y4 = CInt(objReader4.Item(0))


        objReader4.Close()

        If y4 > 0 Then

            ' Rows appear in ID order, matched one to one with the grid rows added below.
            sql4 = "SELECT * FROM Operazioni WHERE Data='" & Principale.DataMySql(DatoData4, "D") & "' ORDER BY ID"
            objCommand7B = New MySqlCommand(sql4, objConnection)
            objReaderOperazioni = objCommand7B.ExecuteReader()

            ''aggiungo in automatico le linee di comando che mi servono sulla datagridview

            DataGridView1.Rows.Add(y4)


            '' LEGGO I VARI DATI DI OGNI COMANDO

            For datoi = 0 To y4 - 1 Step 1

                objReaderOperazioni.Read()


                ' Ora is written as the date, a space and the time (DataMySql(Now.Date, "D") gives
                ' "2024-3-7 0:0:0", then " 9:5:3" follows), so the time is its last part.
                DatoData = (CDate(objReaderOperazioni.Item(2).ToString().Split(" "c).Last()))
                ' Column 1 supplies the date part; column 2 supplies the time.
                DatoOrarioA = (CDate(objReaderOperazioni.Item(1).ToString()))

                ' Hour, minute and second are not zero-padded, so 09:05:03 appears as 9:5:3 after
                ' the date.
                DataGridView1.Rows.Item(datoi).Cells(0).Value = DatoOrarioA.Date + "  /  " + DatoData.Hour.ToString + ":" + DatoData.Minute.ToString + ":" + DatoData.Second.ToString


                ' Record columns 3 and 4 go unchanged into grid columns 1 and 2.
                DataGridView1.Rows.Item(datoi).Cells(1).Value = objReaderOperazioni.Item(3).ToString

                DataGridView1.Rows.Item(datoi).Cells(2).Value = objReaderOperazioni.Item(4).ToString

            Next

            objReaderOperazioni.Close()

        End If


        ' Closing here means the next call reopens the connection.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Exit Sub


ErrorRoutine:
        ' Error-handling routine. Closing the connection also closes a reader left open on it.
        If objConnection.State <> ConnectionState.Closed Then objConnection.Close()

        ' Str puts a leading space before a non-negative error number.
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.", vbOKOnly)

        Dim pathtxt = Application.StartupPath & "\Error.log"

        ' Each failure appends one line with day/month/year, hour and minute, error number and
        ' description, creating the file if it is absent.
        System.IO.File.AppendAllText(pathtxt, System.DateTime.Now.Day.ToString + "/" + System.DateTime.Now.Month.ToString + "/" + System.DateTime.Now.Year.ToString + " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        Exit Sub

    End Sub

    ''' <summary>
    ''' Each date change reloads the grid for the new day.
    ''' </summary>
    Private Sub DateTimePicker1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged

        Call Mostra()

    End Sub

End Class
