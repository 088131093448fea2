' Shows a week of deadlines from the MySQL table Scadenzario in a grid with one column per day and
' three rows per hour, and lists the records of a clicked slot. A change of view mode or start
' hour rebuilds the rows in preparagriglia. That calls impostadati to write the Monday-to-Sunday
' dates into the headers, which in turn calls rimepigriglia to query the week and fill each slot.
' Dates travel only as header text: rimepigriglia and riempilistaappuntamenti both read them back
' from the last ten characters of a header, and read the hour from the label on the first row of
' each three-row block. A filter chosen in ComboBox4 is kept as an SQL fragment in
' CampiComboFiltro and appended to the queries while CheckBox2 is checked.
Imports MySql.Data.MySqlClient

Partial Public Class zScadenzario
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Main connection. rimepigriglia keeps its week reader open on it while the per-slot queries
    ''' run on objConnectionbis, since one MySQL connection serves one open reader at a time. Both
    ''' connections are built from the server, database and login text boxes of Principale when this
    ''' form is created.
    ''' </summary>
    Private objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' Second connection for the per-slot count and detail queries. It is opened and closed once
    ''' for each matched record.
    ''' </summary>
    Private objConnectionbis As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' Monday to Sunday of the shown week as dates, index 0 being Monday, refreshed by impostadati.
    ''' </summary>
    Private GiorniSettimana(6) As Date
    ''' <summary>
    ''' SQL fragments kept at the same index as the ComboBox4 items. Each starts with " AND" because
    ''' it is appended right after the WHERE conditions; modcombofiltro fills index 0.
    ''' </summary>
    Private CampiComboFiltro(5) As String
    ''' <summary>
    ''' Set to 1 by a date change.
    ''' </summary>
    Private primavolta As Integer

    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridView4 As System.Windows.Forms.DataGridView
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox


    ''' <summary>
    ''' Hour list from 0:00 to 23:00, so each item's index equals its hour.
    ''' </summary>
    Private Sub rimpicomboora2()

        ComboBox2.Items.Clear()
        For i As Integer = 0 To 23
            ComboBox2.Items.Add(CStr(i) & ":00")
        Next

    End Sub


    ''' <summary>
    ''' Rebuilds the rows for the chosen view: three rows per hour, with the hour label only in the
    ''' first of the three, and blocks alternating Azure and LightGreen. With RadioButton1 the grid
    ''' covers 0:00 to 23:00 in 72 rows; otherwise it covers 12 hours in 36 rows, starting at the
    ''' hour picked in ComboBox1. Any error is shown to the user and appended to Error.log in the
    ''' application folder.
    ''' </summary>
    Private Sub preparagriglia()

        On Error GoTo errore

        ' Without columns there is nothing to lay out yet, and impostadati also needs columns 1 to
        ' 7.
        If DataGridView1.ColumnCount = 0 Then Exit Sub

        Dim variaora As Object
        ' The index of ComboBox1 is the start hour, since its items run from 0:00 to 12:00 in
        ' order.
        Dim orainiziosettimana As Integer = ComboBox1.SelectedIndex
        DataGridView1.Rows.Clear()


        If RadioButton1.Checked Then
            DataGridView1.Rows.Add(72)
            For i As Integer = 0 To 23
                DataGridView1.Rows(i * 3).Cells(0).Value = CStr(i) & ":00"
            Next
        Else
            DataGridView1.Rows.Add(36)
            For i As Integer = 0 To 11
                ' Example: start index 8 labels rows 0, 3, ..., 33 with 8:00 to 19:00.
                DataGridView1.Rows(i * 3).Cells(0).Value = CStr(i + orainiziosettimana) & ":00"
            Next
        End If


        variaora = "Azure"

        ' Walks the grid block by block; the flag flips after every block, so neighbouring hours
        ' never share a colour.
        For i As Integer = 0 To Int(DataGridView1.Rows.Count - 1) Step 3


            If variaora = "Azure" Then
                DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.Azure
                DataGridView1.Rows(i + 1).DefaultCellStyle.BackColor = Color.Azure
                DataGridView1.Rows(i + 2).DefaultCellStyle.BackColor = Color.Azure
                variaora = "Lightgreen"
            Else
                DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.LightGreen
                DataGridView1.Rows(i + 1).DefaultCellStyle.BackColor = Color.LightGreen
                DataGridView1.Rows(i + 2).DefaultCellStyle.BackColor = Color.LightGreen
                variaora = "Azure"
            End If

        Next

        impostadati() 'devo passare da impostadati per far selezionare la cella senza che sia vuota

' Reached on the normal path too; Err.Number is then 0, so nothing is reported.
errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If

    End Sub

    ''' <summary>
    ''' Switching between the two radio buttons raises CheckedChanged on both, so the grid is
    ''' rebuilt twice with the same result.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        preparagriglia()
    End Sub
    Private Sub RadioButton2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        preparagriglia()
    End Sub


    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        ' Typing is blocked, so the start hour changes only through the list and SelectedIndex
        ' stays equal to the hour used by preparagriglia.
        e.Handled = True
    End Sub


    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' If RadioButton2 was already checked this raises no event, hence the explicit rebuild
        ' that applies the new start hour.
        RadioButton2.Checked = True
        preparagriglia()
    End Sub

    Private Sub DateTimePicker1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged

        CheckBox4.Checked = False 'lo faccio prima di impostadati, perchè poi se cambio filtro aggiorna i dati da impostadati anche se era checked 
        ' The Singola Data fragment holds the picked date, so it is rebuilt before the grid is
        ' refilled.
        If ComboBox4.Text = "Singola Data" Then
            modcombofiltro()
        End If

        impostadati()
        primavolta = 1

    End Sub

    ''' <summary>
    ''' Finds the Monday of the picked week and writes each day's name and date into column headers
    ''' 1 to 7. It stores the same dates in GiorniSettimana, then refills the grid. The date text is
    ''' read back later as the header's last ten characters, so the short date format must produce
    ''' exactly ten characters, as dd/mm/yyyy does.
    ''' </summary>
    Private Sub impostadati()

        On Error GoTo errore
        Dim giorno As Integer
        Dim mese As Integer
        Dim anno As Integer



        giorno = DateTimePicker1.Value.DayOfWeek
        mese = DateTimePicker1.Value.Month
        anno = DateTimePicker1.Value.Year

        ' DayOfWeek counts Sunday as 0; remapping it to 7 makes Monday 1 and Sunday the last day.
        ' A Sunday therefore goes back six days and a Monday goes back zero.
        If DateTimePicker1.Value.DayOfWeek = DayOfWeek.Sunday Then giorno = 7
        ' .Date drops the time, so the week starts at midnight on Monday.
        Dim inizioSett As Date = DateTimePicker1.Value.AddDays(-(giorno - 1)).Date
        Dim resto As TimeSpan = DateTimePicker1.Value.Subtract(inizioSett)

        Dim nomegiorno As String = ""

        For i As Integer = 0 To 6
            Select Case i
                Case 0
                    nomegiorno = "Lunedì"
                Case 1
                    nomegiorno = "Martedì"
                Case 2
                    nomegiorno = "Mercoledì"
                Case 3
                    nomegiorno = "Giovedì"
                Case 4
                    nomegiorno = "Venerdì"
                Case 5
                    nomegiorno = "Sabato"
                Case 6
                    nomegiorno = "Domenica"
            End Select
            ' Column 0 holds the hour labels, so day i goes into column i + 1.
            DataGridView1.Columns(i + 1).HeaderText = nomegiorno & "   " & inizioSett.AddDays(i)
            GiorniSettimana(i) = inizioSett.AddDays(i) 'GIORNI SETTIMANA NEL FORMATO DATA PER FARE I CONTROLLI NELL'APPUNTAMENTO
        Next

        rimepigriglia()

errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If

    End Sub


    ''' <summary>
    ''' Clears the day cells and fills each hour block that has records in the shown week. A count
    ''' query sizes the loop over the week's records. For each record the column is found by its
    ''' date and the block by its hour, and a second query on objConnectionbis counts the records in
    ''' that slot. One record fills the block with three of its fields; several records fill it with
    ''' totals of done and still-to-do records.
    ''' </summary>
    Private Sub rimepigriglia()

        On Error GoTo errore
        Dim SQL As String
        Dim comando As MySqlCommand
        Dim dr As MySqlDataReader
        Dim n_righe As Integer
        Dim m As Integer
        Dim itolta As Integer = 0
        Dim icontrollato As Integer = 0
        Dim vattene As Integer = 0
        Dim datada As Date
        Dim dataa As Date

        ' Closing first means each run starts on a freshly opened connection, even if an earlier
        ' run left it open.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        ' Only the text is cleared; cell colours set by an earlier fill stay until they are
        ' overwritten.
        For a As Integer = 0 To DataGridView1.RowCount - 1
            For b As Integer = 1 To 7
                DataGridView1.Item(b, a).Value = ""
            Next
        Next


        '**************** recupero il filtro se attivo
        Dim filtro As String

        If CheckBox2.Checked = True Then

            If ComboBox4.Text = "" Then
                'significa che me lo ha resettato perchè ho modificato la tabella e devo 
                For mm As Integer = 0 To 5
                    CampiComboFiltro(mm) = ""
                Next
            End If

            ' No selection means no filter, even while CheckBox2 is checked.
            If ComboBox4.SelectedIndex = -1 Then
                filtro = ""
            Else
                filtro = CampiComboFiltro(ComboBox4.SelectedIndex).ToString
            End If
        Else
            filtro = ""
        End If

        ' The header ends with the date, so its last ten characters give the Monday; column 7
        ' gives the Sunday.
        datada = CDate(DataGridView1.Columns(1).HeaderCell.Value.ToString.Substring(DataGridView1.Columns(1).HeaderCell.Value.ToString.Length - 10, 10))
        dataa = CDate(DataGridView1.Columns(7).HeaderCell.Value.ToString.Substring(DataGridView1.Columns(7).HeaderCell.Value.ToString.Length - 10, 10))

        ' The queries use strict > and <, so widening the range by a day on each side keeps Monday
        ' and Sunday inside it.
        datada = datada.AddDays(-1)
        dataa = dataa.AddDays(1)

        ' Counting first gives the number of rows the loop below reads from the second query,
        ' which has the same conditions.
        SQL = "SELECT count(*) FROM Scadenzario WHERE Data>@datada AND Data<@dataa " & filtro

        comando = New MySqlCommand(SQL, objConnection)
        comando.Parameters.AddWithValue("@datada", My.Forms.Principale.DataMySql(datada, "D"))
        comando.Parameters.AddWithValue("@dataa", My.Forms.Principale.DataMySql(dataa, "D"))
        dr = comando.ExecuteReader

        dr.Read()
        n_righe = CInt(dr.Item(0))
        dr.Close()

        If n_righe > 0 Then

            SQL = "SELECT * FROM Scadenzario WHERE Data>@datada AND Data<@dataa " & filtro

            comando = New MySqlCommand(SQL, objConnection)
            comando.Parameters.AddWithValue("@datada", My.Forms.Principale.DataMySql(datada, "D"))
            comando.Parameters.AddWithValue("@dataa", My.Forms.Principale.DataMySql(dataa, "D"))
            dr = comando.ExecuteReader
            Dim colonnatrovata As Integer = 0
            Dim riga As Integer = 0

            'ocio che da 1 a tot === NON prendeva l'ultimo valore ho modificato lo 0
            For i As Integer = 0 To n_righe - 1

                dr.Read()

                For m = 1 To 7

                    ' Field 1 is the record's date and field 2 its hour, as the per-slot queries
                    ' below use them.
                    If DataGridView1.Columns(m).HeaderText.Substring(DataGridView1.Columns(m).HeaderText.Length - 10, 10) = dr.Item(1) Then

                        colonnatrovata = DataGridView1.Columns(m).Index 'MI PRENDO LA COLONNA DOVE DEOVO SCRIVERE QUINDI IL NUMERIO DI COLONNA  =============
                        riga = CInt(dr.Item(2))  'MI PRENDO LA RIGA MIRATA ======================

                        'PER SICUREZZA CONTROLLO CHE QUELL'ORARIO RIENTRI NELL'ORARIO VISUALIZZATO
                        Dim rigadipartenza As Integer = CInt(Replace(DataGridView1.Rows(0).Cells(0).Value, ":00", ""))
                        ' RowCount - 3 is the top row of the last block, which carries the last
                        ' hour label.
                        Dim righediarrivo As Integer = CInt(Replace(DataGridView1.Rows(DataGridView1.RowCount - 3).Cells(0).Value, ":00", ""))
                        ' An hour outside the shown range leaves the column loop, and the record
                        ' is not drawn. Example: a 12-hour view from 8:00 shows hours 8 to 19, so
                        ' an hour of 20 is skipped.
                        If Int(riga) < Int(rigadipartenza) Or Int(riga) > Int(righediarrivo) Then Exit For


                        '******************************************************************
                        'NUMERO DI APPUNTAMENTI (N.B. POSSONO ESSERE ANCHE INESATTI PERCHE DOPO UN RITARDO NON ACCCORGIMENTO DELL'UTENTE POSSONO CREARSI DEGLI IMPORTANTI ERRORI ========
                        '******************************************************************

                        'prendo i valori degli appuntamenti =========================================== 
                        Dim tipoapp As Date = CDate(dr.Item(1))
                        Dim datadamysql As String = My.Forms.Principale.DataMySql(tipoapp, "D")


                        'PRENDO IL NUMERO DI APPUTAMENTI SE C'E M'IPORTA FINO ALLA SECONDA scadenza, nel caso ce ne sono due o più ho bisogno solo del totale
                        '************************************************************
                        If objConnectionbis.State = ConnectionState.Closed Then objConnectionbis.Open()

                        ' The count is taken per slot so that the block shows either the single
                        ' record or a total.
                        SQL = "SELECT count(*) FROM Scadenzario WHERE Data=@data AND Orario=@orario " & filtro

                        Dim comandobis As New MySqlCommand(SQL, objConnectionbis)
                        comandobis.Parameters.AddWithValue("@data", datadamysql)
                        comandobis.Parameters.AddWithValue("@orario", dr.Item(2))
                        Dim drbis As MySqlDataReader = comandobis.ExecuteReader

                        drbis.Read()
                        Dim numscadenze As Object = drbis.Item(0)
                        drbis.Close()


                        If numscadenze = 1 Then

                            'prendo lo stile dall'applistino ==================================================================
                            SQL = "SELECT * FROM Scadenzario WHERE Data=@data AND Orario=@orario " & filtro

                            Dim comandobis1 As New MySqlCommand(SQL, objConnectionbis)
                            comandobis1.Parameters.AddWithValue("@data", datadamysql)
                            comandobis1.Parameters.AddWithValue("@orario", dr.Item(2))
                            Dim drbis1 As MySqlDataReader = comandobis1.ExecuteReader

                            drbis1.Read()

                            ' The block's top row lies three rows per hour after the first shown
                            ' hour. Example: hour 10 with a start of 8 gives rows 6, 7 and 8.
                            DataGridView1.Item(colonnatrovata, ((riga - rigadipartenza) * 3)).Value = drbis1.Item(3).ToString.ToUpper
                            DataGridView1.Item(colonnatrovata, ((riga - rigadipartenza) * 3) + 1).Value = drbis1.Item(13).ToString.ToUpper  'seconda cella 
                            DataGridView1.Item(colonnatrovata, ((riga - rigadipartenza) * 3) + 2).Value = drbis1.Item(4).ToString.ToUpper  'terza cella 

                            'prendo ANCHE lo stile

                            If drbis1.Item(11).ToString = "S" Then
                                ' A record whose field 11 is S counts as done and is drawn blue;
                                ' any other value is drawn red.
                                DataGridView1.Item(colonnatrovata, ((riga - rigadipartenza) * 3)).Style.ForeColor = Color.Blue
                                DataGridView1.Item(colonnatrovata, ((riga - rigadipartenza) * 3) + 1).Style.ForeColor = Color.Blue
                                DataGridView1.Item(colonnatrovata, ((riga - rigadipartenza) * 3) + 2).Style.ForeColor = Color.Blue
                            Else
                                DataGridView1.Item(colonnatrovata, ((riga - rigadipartenza) * 3)).Style.ForeColor = Color.Red
                                DataGridView1.Item(colonnatrovata, ((riga - rigadipartenza) * 3) + 1).Style.ForeColor = Color.Red
                                DataGridView1.Item(colonnatrovata, ((riga - rigadipartenza) * 3) + 2).Style.ForeColor = Color.Red
                            End If
                            drbis1.Close()
                        Else
                            ' Several records: the top row shows how many there are, and the other
                            ' two rows get the done and still-to-do totals written after the loop.
                            DataGridView1.Item(colonnatrovata, ((riga - rigadipartenza) * 3)).Value = numscadenze & " SCADENZE"
                            'mi tituzao il numero tot e devo disegnarmi il resto 
                            'STO ORA CONTROLLANDO GLI STILI DEGLI APPUNTAMENTO PER VEDERE SE VANNO DA CONCLUSO A CONCLUSO O VICEVERSA 


                            SQL = "SELECT * FROM Scadenzario WHERE Data=@data AND Orario=@orario " & filtro


                            Dim comandobis1 As New MySqlCommand(SQL, objConnectionbis)
                            comandobis1.Parameters.AddWithValue("@data", datadamysql)
                            comandobis1.Parameters.AddWithValue("@orario", dr.Item(2))
                            Dim drbis1 As MySqlDataReader = comandobis1.ExecuteReader


                            ' Each record adds to itolta when done or to icontrollato when not.
                            ' The colours are set again on every pass, so the last record decides
                            ' the top row: blue if done, red if not. The second row ends blue and
                            ' the third red. Example: a to-do record followed by a done one ends
                            ' with a blue top row, 1 FATTE and 1 DA FARE.
                            For k As Integer = 0 To numscadenze - 1

                                drbis1.Read()

                                If drbis1.Item(11).ToString = "S" Then
                                    itolta = itolta + 1
                                Else
                                    vattene = 1
                                    icontrollato = icontrollato + 1
                                End If

                                DataGridView1.Item(colonnatrovata, ((riga - rigadipartenza) * 3)).Style.Alignment = DataGridViewContentAlignment.MiddleCenter

                                If vattene = 0 Then
                                    DataGridView1.Item(colonnatrovata, ((riga - rigadipartenza) * 3)).Style.ForeColor = Color.Blue
                                    DataGridView1.Item(colonnatrovata, ((riga - rigadipartenza) * 3) + 1).Style.ForeColor = Color.Blue
                                    DataGridView1.Item(colonnatrovata, ((riga - rigadipartenza) * 3) + 2).Style.ForeColor = Color.Red
                                Else
                                    DataGridView1.Item(colonnatrovata, ((riga - rigadipartenza) * 3)).Style.ForeColor = Color.Red
                                    DataGridView1.Item(colonnatrovata, ((riga - rigadipartenza) * 3) + 1).Style.ForeColor = Color.Blue
                                    DataGridView1.Item(colonnatrovata, ((riga - rigadipartenza) * 3) + 2).Style.ForeColor = Color.Red
                                    vattene = 0
                                End If
                            Next

                            drbis1.Close()

                            DataGridView1.Item(colonnatrovata, ((riga - rigadipartenza) * 3) + 1).Value = CStr(itolta) & " FATTE" 'seconda cella 
                            DataGridView1.Item(colonnatrovata, ((riga - rigadipartenza) * 3) + 2).Value = CStr(icontrollato) & " DA FARE" 'terza cella

                        End If

                        ' Closed after each match, so the next matched record opens it again.
                        If objConnectionbis.State = ConnectionState.Open Then objConnectionbis.Close()

                    End If
                Next

                ' Counters restart for every record read. A slot with several records is redrawn
                ' once per record, and each redraw must count from zero.
                itolta = 0
                icontrollato = 0

            Next

            dr.Close()

        End If


        If objConnection.State = ConnectionState.Open Then objConnection.Close()

errore:
        ' objConnectionbis is closed on both the normal path and the error path.
        If objConnectionbis.State = ConnectionState.Open Then objConnectionbis.Close()
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If

    End Sub


    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        clickgriglia()
    End Sub

    ''' <summary>
    ''' Handles a click on the week grid: it empties and locks the appointment fields and sets the
    ''' buttons. It then moves the selection to the top row of the clicked hour block and lists that
    ''' slot's records in DataGridView4 when the block is not empty.
    ''' </summary>
    Private Sub clickgriglia()

        On Error GoTo errore

        If DataGridView1.CurrentCell.RowIndex <> -1 Then
            cancellacampi()

            Button5.Enabled = True
            Button1.Enabled = False
            Button2.Enabled = False
            Button3.Enabled = False

            Button6.Visible = False
            Button7.Enabled = False
            Button9.Visible = False
            TextBox5.Visible = False
            CheckBox1.Visible = False

            disattivacampi()

            Dim cx, cy, resto As Integer
            cx = DataGridView1.CurrentCellAddress.X
            cy = DataGridView1.CurrentCellAddress.Y
            ' The hour column holds no records; returning here leaves DataGridView4 as it was.
            If cx = 0 Then Exit Sub

            ' resto is the offset inside the block. Example: a click on row 7 gives 1, so row 6
            ' becomes current.
            Math.DivRem(cy, 3, resto)
            DataGridView1.CurrentCell = DataGridView1(cx, cy - resto)  'per farmi seleezionare comunque solo la riga centrale ... e anche quella che evidenzia tutta la riga perche mi serve per selezionare comunque la cella principale e non fare casino

            ' The top row holds either the single record's first field or the count text, so an
            ' empty top row means an empty slot.
            If DataGridView1.CurrentCell.Value.ToString <> "" Then
                ' riempilistaappuntamenti writes by index from row 0, so the old rows must be
                ' removed first.
                svuotalista()
                riempilistaappuntamenti()  'NON POSSO FARLO PERCHE NON CE UN ID MA PASSO PER RIEMPI LISTA POI VERIFICO SE ESISTE UN APPUNTMENTO NELLA DATA E ORA STABILITA RECUPERO LA CHIAVE E CARICO TUTTO SE NO VUOTO
            Else
                svuotalista()
            End If

        End If

errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If

    End Sub

    Private Sub svuotalista()
        DataGridView4.Rows.Clear()
    End Sub

    ''' <summary>
    ''' Fills the hour lists, the filters and the week of today, shown 24 hours a day.
    ''' </summary>
    Private Sub zScadenzario_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        rimpicomboora2()
        ' A 12-hour view starts at the picked hour, so the last start is 12:00 (12:00 to 23:00).
        For i As Integer = 0 To 12
            ComboBox1.Items.Add(CStr(i) & ":00")
        Next
        modcombofiltro()
        ' The grid is built first: a change of date refills the blocks it already has.
        RadioButton1.Checked = True
        ' Raises ValueChanged only when today differs from the picker's current value.
        DateTimePicker1.Value = Date.Today
    End Sub

    ''' <summary>
    ''' Fills ComboBox4 with the filter and CampiComboFiltro with its SQL fragment, at the same
    ''' index. "Singola Data" takes the date picked in DateTimePicker1, so it is rebuilt when
    ''' the date changes.
    ''' </summary>
    Private Sub modcombofiltro()
        ' Clearing the items resets SelectedIndex to -1; saving and restoring it keeps the user's
        ' choice across the rebuild.
        Dim Scelta As Integer = ComboBox4.SelectedIndex
        ComboBox4.Items.Clear()
        ComboBox4.Items.Add("Singola Data")
        ' The date is taken without its time part, so the fragment matches the whole day.
        CampiComboFiltro(0) = " AND Data='" & Principale.DataMySql(DateTimePicker1.Value.Date, "D") & "'"
        ComboBox4.SelectedIndex = Scelta
    End Sub

    ''' <summary>
    ''' Empties the fields of the appointment.
    ''' </summary>
    Private Sub cancellacampi()
        TextBox5.Text = ""
        ComboBox2.Text = ""
        CheckBox1.Checked = False
    End Sub

    ''' <summary>
    ''' Locks the same three fields that cancellacampi empties.
    ''' </summary>
    Private Sub disattivacampi()
        TextBox5.Enabled = False
        ComboBox2.Enabled = False
        CheckBox1.Enabled = False
    End Sub

    ''' <summary>
    ''' Fills DataGridView4 with the appointments of the day and hour of the selected block, with the
    ''' active filter, blue when done and red when still to do, as zSchedaCliente does for a client.
    ''' </summary>
    Private Sub riempilistaappuntamenti()
        On Error GoTo Err_Handler
        ' The current cell must be on the top row of a block, as clickgriglia ensures, because
        ' only that row carries the hour label read below.
        Dim Colonna As Integer = DataGridView1.CurrentCell.ColumnIndex
        Dim Giorno As Date = CDate(DataGridView1.Columns(Colonna).HeaderText.Substring(DataGridView1.Columns(Colonna).HeaderText.Length - 10, 10))
        Dim Ora As Integer = CInt(Replace(DataGridView1.Rows(DataGridView1.CurrentCell.RowIndex).Cells(0).Value, ":00", ""))
        Dim filtro As String = ""
        ' Uses the same filter as the grid, so the list matches the totals shown in the block.
        If CheckBox2.Checked = True And ComboBox4.SelectedIndex <> -1 Then filtro = CampiComboFiltro(ComboBox4.SelectedIndex)
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' Records are grouped by their Fatto value and, within each group, listed in order of
        ' insertion, oldest first.
        Dim myCommand As New MySqlCommand("SELECT * FROM Scadenzario WHERE Data=@data AND Orario=@orario " & filtro & " ORDER BY Fatto, Datainserimento ASC", objConnection)
        myCommand.Parameters.AddWithValue("@data", Principale.DataMySql(Giorno, "D"))
        myCommand.Parameters.AddWithValue("@orario", Ora)
        Dim objReader As MySqlDataReader = myCommand.ExecuteReader()
        Dim Data As Date
        Dim i As Integer = 0
        While objReader.Read()
            DataGridView4.Rows.Add(1)
            ' The date is shown as day/month/year without zero padding.
            Data = CType(objReader.Item(1).ToString, Date)
            DataGridView4.Item(0, i).Value = objReader.Item(0)
            DataGridView4.Item(1, i).Value = Data.Day & "/" & Data.Month & "/" & Data.Year
            DataGridView4.Item(2, i).Value = objReader.Item(3).ToString
            DataGridView4.Item(3, i).Value = objReader.Item(13).ToString
            ' Fields 6 to 9 are joined with no separator.
            DataGridView4.Item(4, i).Value = objReader.Item(6).ToString & objReader.Item(7).ToString & objReader.Item(8).ToString & objReader.Item(9).ToString
            DataGridView4.Rows(i).DefaultCellStyle.ForeColor = If(objReader.Item(11).ToString = "S", Color.Blue, Color.Red)
            i += 1
        End While
        objReader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
Err_Handler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub
End Class
