' Edits and saves an existing order: picking a year lists that year's months, picking a month
' lists its order numbers, and emettifattura writes the edited order back to the database. Each
' pick empties and refills the combos below it, so the number in ComboBox7 always belongs to the
' year and month above it. emettifattura finds the order's ID from its number and year, then
' rewrites the order row, its header, its client row and its lines under that ID, and records the
' change in Operazioni. All methods share objConnection and close it when they finish; errors show
' a message and are appended to Error.log. The three amount boxes accept only digits, backspace
' and comma, and clear a "0,00" placeholder when clicked.
Partial Public Class zVisualOrdinazione
    Inherits System.Windows.Forms.Form

    Private Sub emettifattura()
        Dim perc As Double
        ' Any runtime error jumps to Err_. On success, control also falls through to Err_, where
        ' an Err.Number of 0 means nothing is reported.
        On Error GoTo Err_

        Dim comm As New MySql.Data.MySqlClient.MySqlCommand
        ' Open is called without checking the state, so the shared connection must be closed on
        ' entry, as riempimesi and riempinumeri leave it; an already open connection raises an
        ' error and goes to Err_.
        objConnection.Open()
        comm.Connection = objConnection
        Dim i As Integer
        Dim querystring As String
        Dim pass As String
        Dim datacalendario As Date
        Dim giornoOggi As Integer
        Dim mese As Integer
        datacalendario = Date.Now.Date
        giornoOggi = datacalendario.Day
        mese = datacalendario.Month
        i = datacalendario.Year

        '------------CONTROLLO-------------
        querystring = "SELECT ID FROM Ordinazioni WHERE Numero=@numero AND Anno=@anno"
        ' Finds the order ID from the number and year combos and reads only the first matching
        ' row. If none matches, Read returns False and Item(0) raises an error before anything has
        ' been written.
        Dim comando As New MySql.Data.MySqlClient.MySqlCommand(querystring, objConnection)
        comando.Parameters.AddWithValue("@numero", ComboBox7.Text)
        comando.Parameters.AddWithValue("@anno", ComboBox1.Text)
        Dim myReader1 As MySql.Data.MySqlClient.MySqlDataReader
        myReader1 = comando.ExecuteReader()
        myReader1.Read()
        Dim Fattura As Integer
        Fattura = myReader1.Item(0)
        myReader1.Close()

        ' Rewrites the order's own fields under the ID just found. GIORNO is not declared in this
        ' method. The three amounts are sent as the text boxes hold them.
        querystring = "UPDATE Ordinazioni SET Numero=@numero,Giorno=@giorno,Mese=@mese,Anno=@anno,Pagamento=@pagamento,ST=@st,SIN=@sin,SIM=@sim WHERE ID=" & Fattura & ""
        Dim command As New MySql.Data.MySqlClient.MySqlCommand(querystring, objConnection)
        command.Parameters.AddWithValue("@numero", ComboBox7.Text)
        command.Parameters.AddWithValue("@giorno", GIORNO)
        command.Parameters.AddWithValue("@mese", ComboBox9.Text)
        command.Parameters.AddWithValue("@anno", ComboBox1.Text)
        command.Parameters.AddWithValue("@pagamento", ComboBox4.Text)
        command.Parameters.AddWithValue("@st", TextBox15.Text)
        command.Parameters.AddWithValue("@sin", TextBox16.Text)
        command.Parameters.AddWithValue("@sim", TextBox17.Text)
        Dim Response As MySql.Data.MySqlClient.MySqlDataAdapter = command.ExecuteScalar()

        ' Only the first row of DatiOrdinazione is read; columns 1 to 10 become the header values,
        ' and column 0 is not used.
        querystring = "SELECT * FROM DatiOrdinazione"
        Dim command1 As New MySql.Data.MySqlClient.MySqlCommand(querystring, objConnection)
        Dim myReader As MySql.Data.MySqlClient.MySqlDataReader
        myReader = command1.ExecuteReader()
        myReader.Read()
        Dim NOME As String = myReader.Item(1).ToString
        Dim VIA As String = myReader.Item(2).ToString
        Dim N As String = myReader.Item(3).ToString
        Dim CAP As String = myReader.Item(4).ToString
        Dim CITTA As String = myReader.Item(5).ToString
        Dim STATO As String = myReader.Item(6).ToString
        Dim PIVA As String = myReader.Item(7).ToString
        Dim CF As String = myReader.Item(8).ToString
        Dim REG As String = myReader.Item(9).ToString
        Dim LOGO As String = myReader.Item(10).ToString

        myReader.Close()
        ' The header stored for this order is overwritten with the current DatiOrdinazione values
        ' each time the order is saved.
        querystring = "UPDATE IntestazioneOrdinazione SET " & _
                      "Nome=@nome," & _
                      "Via=@via," & _
                      "N=@n," & _
                      "CAP=@cap," & _
                      "Citta=@citta," & _
                      "Stato=@stato," & _
                      "Piva=@piva," & _
                      "CF=@cf," & _
                      "Reg=@reg," & _
                      "Logo=@logo" & _
                      " WHERE Fattura=" & Fattura & ""
        Dim command2 As New MySql.Data.MySqlClient.MySqlCommand(querystring, objConnection)
        command2.Parameters.AddWithValue("@nome", NOME)
        command2.Parameters.AddWithValue("@via", VIA)
        command2.Parameters.AddWithValue("@n", N)
        command2.Parameters.AddWithValue("@cap", CAP)
        command2.Parameters.AddWithValue("@citta", CITTA)
        command2.Parameters.AddWithValue("@stato", STATO)
        command2.Parameters.AddWithValue("@piva", PIVA)
        command2.Parameters.AddWithValue("@cf", CF)
        command2.Parameters.AddWithValue("@reg", REG)
        command2.Parameters.AddWithValue("@logo", LOGO)
        Dim Response1 As MySql.Data.MySqlClient.MySqlDataAdapter = command2.ExecuteScalar()

        ' The client ID is the CLIENTE entry at ComboBox11's selected position. A count of exactly
        ' 1 means the record still exists and its stored data is used; any other count leads to
        ' the Else branch and the fields on screen.
        querystring = "SELECT count(*) FROM Fornitori WHERE ID=@id"
        Dim comando1 As New MySql.Data.MySqlClient.MySqlCommand(querystring, objConnection)
        comando1.Parameters.AddWithValue("@id", CLIENTE(ComboBox11.SelectedIndex))
        Dim myReader3 As MySql.Data.MySqlClient.MySqlDataReader
        myReader3 = comando1.ExecuteReader()
        myReader3.Read()
        Dim conta As Integer = myReader3.Item(0)
        myReader3.Close()
        If conta = 1 Then
            ' Fornitori uses a different column layout from DatiOrdinazione: Piva is 6, CF 7,
            ' Stato 11 and Prov 31. The header variables are reused and now hold the client's
            ' values.
            querystring = "SELECT * FROM Fornitori WHERE ID=@id"
            Dim command2x As New MySql.Data.MySqlClient.MySqlCommand(querystring, objConnection)
            command2x.Parameters.AddWithValue("@id", CLIENTE(ComboBox11.SelectedIndex))
            Dim myReaderx As MySql.Data.MySqlClient.MySqlDataReader
            myReaderx = command2x.ExecuteReader()
            myReaderx.Read()
            Dim PROV
            NOME = myReaderx.Item(1).ToString
            VIA = myReaderx.Item(2).ToString
            N = myReaderx.Item(3).ToString
            CAP = myReaderx.Item(4).ToString
            CITTA = myReaderx.Item(5).ToString
            PIVA = myReaderx.Item(6).ToString
            CF = myReaderx.Item(7).ToString
            PROV = myReaderx.Item(31).ToString
            STATO = myReaderx.Item(11).ToString
            myReaderx.Close()
            Dim INTE

            ' Intestazione is R when RadioButton1 is checked, otherwise CN. The Else branch
            ' repeats this rule, so change both branches together.
            If RadioButton1.Checked = True Then
                INTE = "R"
            Else
                INTE = "CN"
            End If

            querystring = "UPDATE ClienteOrdinazione SET " & _
                          "Nome=@nome," & _
                          "Via=@via," & _
                          "N=@n," & _
                          "CAP=@cap," & _
                          "Città=@citta," & _
                          "Piva=@piva," & _
                          "CF=@cf," & _
                          "Stato=@stato," & _
                          "Prov=@prov," & _
                          "Intestazione=@intestazione" & _
                          "  WHERE Fattura=" & Fattura & ""

            Dim command3 As New MySql.Data.MySqlClient.MySqlCommand(querystring, objConnection)
            command3.Parameters.AddWithValue("@nome", NOME)
            command3.Parameters.AddWithValue("@via", VIA)
            command3.Parameters.AddWithValue("@n", N)
            command3.Parameters.AddWithValue("@cap", CAP)
            command3.Parameters.AddWithValue("@citta", CITTA)
            command3.Parameters.AddWithValue("@piva", PIVA)
            command3.Parameters.AddWithValue("@cf", CF)
            command3.Parameters.AddWithValue("@stato", STATO)
            command3.Parameters.AddWithValue("@prov", PROV)
            command3.Parameters.AddWithValue("@intestazione", INTE)
            Dim Response2 As MySql.Data.MySqlClient.MySqlDataAdapter = command3.ExecuteScalar()

        Else
            ' The client record is gone, so the client row is filled from the form: ComboBox8
            ' supplies the name, and TextBox18 and TextBox22 the state and province.
            MsgBox("I Dati del Cliente sono stati rimossi dal DataBase!" & Chr(13) & "L'ordinazione sarà emessa con i dati visualizzati.", MsgBoxStyle.Exclamation)
            Dim INTE

            If RadioButton1.Checked = True Then
                INTE = "R"
            Else
                INTE = "CN"
            End If

            querystring = "UPDATE ClienteOrdinazione SET " & _
                                 "Nome=@nome," & _
                                 "Via=@via," & _
                                 "N=@n," & _
                                 "CAP=@cap," & _
                                 "Città=@citta," & _
                                 "Piva=@piva," & _
                                 "CF=@cf," & _
                                 "Stato=@stato," & _
                                 "Prov=@prov," & _
                                 "Intestazione=@intestazione" & _
                                 " WHERE Fattura=" & Fattura & ""
            Dim command3 As New MySql.Data.MySqlClient.MySqlCommand(querystring, objConnection)
            command3.Parameters.AddWithValue("@nome", ComboBox8.Text)
            command3.Parameters.AddWithValue("@via", TextBox8.Text)
            command3.Parameters.AddWithValue("@n", TextBox3.Text)
            command3.Parameters.AddWithValue("@cap", TextBox4.Text)
            command3.Parameters.AddWithValue("@citta", TextBox5.Text)
            command3.Parameters.AddWithValue("@piva", TextBox7.Text)
            command3.Parameters.AddWithValue("@cf", TextBox9.Text)
            command3.Parameters.AddWithValue("@stato", TextBox18.Text)
            command3.Parameters.AddWithValue("@prov", TextBox22.Text)
            command3.Parameters.AddWithValue("@intestazione", INTE)
            Dim Response2 As MySql.Data.MySqlClient.MySqlDataAdapter = command3.ExecuteScalar()
        End If

        '-----------ELIMINO IL CONTENUTO-----------
        querystring = "DELETE FROM ContenutoOrdinazione WHERE Fattura=" & Fattura & ""

        ' Every stored line of this order is deleted and the grid is inserted again, so a row
        ' removed from the grid also leaves the database. An empty grid leaves the order with no
        ' lines.
        Dim command4 As New MySql.Data.MySqlClient.MySqlCommand(querystring, objConnection)
        Dim Response3 As MySql.Data.MySqlClient.MySqlDataAdapter = command4.ExecuteScalar()

        ' i first held the year; here it is reused as the row index from 0 to RowCount - 1.
        For i = 0 To DataGridView1.RowCount - 1
            ' The names follow the grid as riempirighefattura fills it: cell 3 is the description,
            ' 0 the unit, 1 the quantity, 2 the code, 4 the unit price, 6 the rate, 7 the discount.
            ' Commas become dots, as in zInsOrdinazione, so that MySQL reads "0,50" as 0.5 and not 0.
            Dim estremi As String = DataGridView1.Rows(i).Cells(3).Value
            Dim descrizione As String = DataGridView1.Rows(i).Cells(0).Value
            ' Cells 1, 4 and 7 call ToString, so an empty cell there raises an error. It jumps to
            ' Err_ after the delete has already removed the old lines.
            Dim prezzo As String = DataGridView1.Rows(i).Cells(1).Value.ToString.Replace(",", ".")
            Dim quantità As String = DataGridView1.Rows(i).Cells(2).Value
            Dim totale As String = DataGridView1.Rows(i).Cells(4).Value.ToString.Replace(",", ".")
            Dim iva As String = DataGridView1.Rows(i).Cells(6).Value
            Dim sconto As String = DataGridView1.Rows(i).Cells(7).Value.ToString.Replace(",", ".")
            ' The rate text becomes a fraction, e.g. "22" becomes 0.22 and "0" or "Esente" 0.
            perc = Val(iva) / 100

            ' Prez3 is the price that riempirighefattura reads back, so it is stored too.
            querystring = "INSERT INTO ContenutoOrdinazione (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & _
            "" & Fattura & ",@estremi,@descrizione,@prezzo,@totale,@perc,@sconto,@codice,@totale)"
            ' Fattura is joined into VALUES as an Integer, and the other values are parameters.
            ' @totale is bound once and fills both PrezzoUni and Prez3.
            Dim command5 As New MySql.Data.MySqlClient.MySqlCommand(querystring, objConnection)
            command5.Parameters.AddWithValue("@estremi", estremi)
            command5.Parameters.AddWithValue("@descrizione", descrizione)
            command5.Parameters.AddWithValue("@prezzo", prezzo)
            command5.Parameters.AddWithValue("@totale", totale)
            command5.Parameters.AddWithValue("@perc", perc)
            command5.Parameters.AddWithValue("@sconto", sconto)
            command5.Parameters.AddWithValue("@codice", quantità)
            Dim Response4 As MySql.Data.MySqlClient.MySqlDataAdapter = command5.ExecuteScalar()
        Next
        ' Reopens the connection only if it was closed, so the log insert has an open connection.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim texto As String = Principale.TextBox6.Text
        querystring = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@data,@ora,@testo,@utente);"
        Dim comando22 As New MySql.Data.MySqlClient.MySqlCommand(querystring, objConnection)
        comando22.Parameters.AddWithValue("@data", Principale.DataMySql(Now.Date, "D"))
        ' The time part is hour, minute and second without zero padding, so 9:05:03 is written as
        ' 9:5:3 after the date text.
        comando22.Parameters.AddWithValue("@ora", Principale.DataMySql(Now.Date, "D") & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second)
        ' For order number 12 the text reads "Modificata l'ordinazione N°12 del" followed by the
        ' text in the year combo.
        comando22.Parameters.AddWithValue("@testo", "Modificata l'ordinazione N°" & ComboBox7.Text & " del " & ComboBox1.Text)
        comando22.Parameters.AddWithValue("@utente", texto)
        Dim myRead As MySql.Data.MySqlClient.MySqlDataAdapter = comando22.ExecuteScalar()

        ' Closing here lets the next emettifattura call, which opens without checking, run
        ' normally.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        '-----CHIUDO LA CONNESSIONE-----
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

Err_:
        If Err.Number = 0 Then
        Else
            ' The connection is closed before reporting, so a later call that opens without
            ' checking does not meet an open connection.
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path = Application.StartupPath + "\Error.log"
            ' Day, month, year, hour and minute are written without zero padding and followed by
            ' the error number, Erl and the description. AppendAllText creates Error.log in the
            ' startup folder if it is missing.
            Dim messaggio As String = Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" + Now.Hour.ToString + ":" + Now.Minute.ToString + " - Error Number: " + Err.Number.ToString + " Line:" + Erl.ToString + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description.ToString + vbCrLf
            System.IO.File.AppendAllText(path, messaggio)
        End If
    End Sub

    ''' <summary>
    ''' Keeps only digits, backspace (8) and comma (44); any other key is dropped by setting
    ''' Handled. The comma is allowed because amounts are written with a decimal comma, as in
    ''' "0,00".
    ''' </summary>
    Private Sub TextBox15_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        If Not IsNumeric(e.KeyChar) And Not e.KeyChar = ChrW(8) And Not e.KeyChar = ChrW(44) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Clears the "0,00" placeholder so typing starts in an empty box; any other value is kept.
    ''' </summary>
    Private Sub TextBox15_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        If TextBox15.Text = "0,00" Then TextBox15.Text = ""

    End Sub


    ''' <summary>
    ''' Same key filter as TextBox15: digits, backspace and comma only.
    ''' </summary>
    Private Sub TextBox16_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        If Not IsNumeric(e.KeyChar) And Not e.KeyChar = ChrW(8) And Not e.KeyChar = ChrW(44) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Clears the "0,00" placeholder as TextBox15 does.
    ''' </summary>
    Private Sub TextBox16_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        If TextBox16.Text = "0,00" Then TextBox16.Text = ""

    End Sub

    ''' <summary>
    ''' Same key filter as TextBox15 and TextBox16.
    ''' </summary>
    Private Sub TextBox17_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        If Not IsNumeric(e.KeyChar) And Not e.KeyChar = ChrW(8) And Not e.KeyChar = ChrW(44) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Clears the "0,00" placeholder as the other two amount boxes do.
    ''' </summary>
    Private Sub TextBox17_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        If TextBox17.Text = "0,00" Then TextBox17.Text = ""

    End Sub

    ''' <summary>
    ''' Acts only on a real year, not the Selezionare prompt. The months are refilled, and the
    ''' number combo is emptied and disabled, so no number from the previous year stays selected.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged_1(sender As System.Object, e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        If ComboBox1.Text <> "Selezionare" Then
            ComboBox9.Enabled = True
            riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            cancellafattura()
        End If
    End Sub
    ''' <summary>
    ''' Fills ComboBox9 with the distinct months that have orders in the chosen year. A count query
    ''' runs first, and the loop reads exactly that many rows from the second query. With none, the
    ''' combo shows Nessuna ordinazione and is disabled, overriding the Enabled set by the caller.
    ''' </summary>
    Private Sub riempimesi()
        On Error GoTo Err_
        Dim cliente As New MySql.Data.MySqlClient.MySqlCommand
        ' Unlike emettifattura, this opens the connection only when it is closed.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cliente.Connection = objConnection
        Dim i As Integer
        Dim Cust As Integer
        Dim querystring As String

        querystring = "SELECT count(*) FROM (SELECT DISTINCT Mese FROM Ordinazioni WHERE Anno=@anno) AS t"
        Dim comando4 As New MySql.Data.MySqlClient.MySqlCommand(querystring, objConnection)
        comando4.Parameters.AddWithValue("@anno", ComboBox1.Text)
        Dim myReader4 As MySql.Data.MySqlClient.MySqlDataReader
        myReader4 = comando4.ExecuteReader()
        myReader4.Read()
        Cust = myReader4.Item(0)
        myReader4.Close()
        ' Items are cleared even when the count is 0, so no months from a previous year remain.
        ComboBox9.Items.Clear()
        If Cust <> 0 Then
            querystring = "SELECT Mese FROM (SELECT DISTINCT Mese FROM Ordinazioni WHERE Anno=@anno) AS t"
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(querystring, objConnection)
            cmd.Parameters.AddWithValue("@anno", ComboBox1.Text)
            Dim myReader As MySql.Data.MySqlClient.MySqlDataReader
            myReader = cmd.ExecuteReader()
            For i = 0 To Cust - 1
                myReader.Read()
                ComboBox9.Items.Add(myReader.Item(0))
            Next
            myReader.Close()
            ' The prompt text matches the Selezionare check in ComboBox9_SelectedIndexChanged,
            ' which ignores it.
            ComboBox9.Text = "Selezionare"
            ComboBox9.Enabled = True
        Else
            ComboBox9.Text = "Nessuna ordinazione"
            ComboBox9.Enabled = False
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Err_:
        ' Also reached on success; a zero Err.Number skips the report.
        If Err.Number = 0 Then

        Else
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path = Application.StartupPath + "\Error.log"
            Dim messaggio As String = Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" + Now.Hour.ToString + ":" + Now.Minute.ToString + " - Error Number: " + Err.Number.ToString + " Line:" + Erl.ToString + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description.ToString + vbCrLf
            System.IO.File.AppendAllText(path, messaggio)
        End If
    End Sub
    ''' <summary>
    ''' Follows the same steps as riempimesi one level down: lists the order numbers for the chosen
    ''' year and month in ComboBox7, and the count query sets how many rows the loop reads. The
    ''' month is matched by ComboBox9's text, which riempimesi filled from the Mese column.
    ''' </summary>
    Private Sub riempinumeri()
        On Error GoTo Err_
        Dim cliente As New MySql.Data.MySqlClient.MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cliente.Connection = objConnection
        Dim i As Integer
        Dim Cust As Integer
        Dim querystring As String

        querystring = "SELECT count(*) FROM Ordinazioni WHERE Anno=@anno AND Mese=@mese"
        Dim comando4 As New MySql.Data.MySqlClient.MySqlCommand(querystring, objConnection)
        comando4.Parameters.AddWithValue("@anno", ComboBox1.Text)
        comando4.Parameters.AddWithValue("@mese", ComboBox9.Text)
        Dim myReader4 As MySql.Data.MySqlClient.MySqlDataReader
        myReader4 = comando4.ExecuteReader()
        myReader4.Read()
        Cust = myReader4.Item(0)
        myReader4.Close()
        ComboBox7.Items.Clear()
        If Cust <> 0 Then
            querystring = "SELECT Numero FROM Ordinazioni WHERE Anno=@anno AND Mese=@mese"
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(querystring, objConnection)
            cmd.Parameters.AddWithValue("@anno", ComboBox1.Text)
            cmd.Parameters.AddWithValue("@mese", ComboBox9.Text)
            Dim myReader As MySql.Data.MySqlClient.MySqlDataReader
            myReader = cmd.ExecuteReader()
            For i = 0 To Cust - 1
                myReader.Read()
                ComboBox7.Items.Add(myReader.Item(0))
            Next
            myReader.Close()
            ComboBox7.Text = "Selezionare"
            ComboBox7.Enabled = True
        Else
            ' With no orders in that month, ComboBox7 is disabled, so no order number can be
            ' picked for it.
            ComboBox7.Text = "Nessuna ordinazione"
            ComboBox7.Enabled = False
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Err_:
        If Err.Number = 0 Then

        Else
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path = Application.StartupPath + "\Error.log"
            Dim messaggio As String = Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" + Now.Hour.ToString + ":" + Now.Minute.ToString + " - Error Number: " + Err.Number.ToString + " Line:" + Erl.ToString + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description.ToString + vbCrLf
            System.IO.File.AppendAllText(path, messaggio)
        End If
    End Sub
    ''' <summary>
    ''' Ignores the prompt text. A real month enables ComboBox7 and refills it, and riempinumeri may
    ''' disable it again if the month has no orders.
    ''' </summary>
    Private Sub ComboBox9_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged
        If ComboBox9.Text <> "Selezionare" Then
            ComboBox7.Enabled = True
            riempinumeri()
            cancellafattura()
        End If
    End Sub

End Class
