' Edits an existing receipt on this form and saves it back: it clears rows and customer fields,
' looks up articles, filters numeric input and writes the edited receipt to the database.
' emettifattura drives the save over the shared objConnection. It finds the receipt ID by number
' and year, updates the header, copies the issuer data and updates the customer. It then replaces
' every content row with the grid rows and logs an Operazioni entry. cancellafattura runs after
' the user confirms or after a year is chosen; it empties the grid, resets the totals grids to
' "0,00" and clears the customer. Methods that touch the database jump on any error to a handler
' that shows a message and appends a line to Error.log beside the executable.
Imports System.IO
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports Microsoft.Office.Interop

Partial Public Class VisualRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Empties the entry fields for one line item and leaves the grid and totals untouched.
    ''' </summary>
    Private Sub cancellariga()
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
        TextBox14.Text = ""
        ComboBox2.Text = ""
        ComboBox3.Text = ""

    End Sub


    ''' <summary>
    ''' Sets ARTIVA and the visibility of the exemption controls from the rate in cell 6. The first
    ''' row whose rate is "0" sets ARTIVA to 1, shows ComboBox6, TextBox13 and both labels with
    ''' ComboBox6 locked, and stops. Every other row sets the opposite state, so after the loop
    ''' ARTIVA is 1 only if some row has rate "0". With an empty grid nothing changes and the
    ''' previous state stays.
    ''' </summary>
    Private Sub controlloartiva()
        Dim i As Integer
        For i = 0 To (Me.DataGridView1.RowCount - 1)
            If Me.DataGridView1.Rows(i).Cells(6).Value = "0" Then
                ARTIVA = 1
                Me.ComboBox6.Enabled = False
                Me.ComboBox6.Visible = True
                Me.TextBox13.Visible = True
                Me.Label17.Visible = True
                Me.Label18.Visible = True
                Exit Sub
            Else
                ARTIVA = 0
                Me.ComboBox6.Enabled = True
                Me.ComboBox6.Visible = False
                Me.TextBox13.Visible = False
                Me.Label17.Visible = False
                Me.Label18.Visible = False
            End If
        Next

    End Sub

    ''' <summary>
    ''' Asks for confirmation before clearing, because cancellafattura drops every grid row and the
    ''' customer fields.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Dim risposta As MsgBoxResult
        risposta = MsgBox("Cancellare tutte le righe della Ricevuta Fiscale?", MsgBoxStyle.YesNo)
        If risposta = MsgBoxResult.Yes Then
            cancellafattura()
        End If
    End Sub

    Private Sub cancellafattura()
        ' Any error jumps to the handler below, which reports and logs it instead of raising; one
        ' such error is DataGridView2 having fewer than four rows.
        On Error GoTo erroreSalvataggio:

        Me.DataGridView1.Rows.Clear()

        ' Resets the first four rows of the totals grid in columns 0, 2 and 3 and leaves column 1
        ' as it is. The "0,00" text uses the comma decimal separator that the numeric text boxes
        ' expect.
        For i = 0 To 3
            Me.DataGridView2.Rows(i).Cells(0).Value = "0,00"
            Me.DataGridView2.Rows(i).Cells(2).Value = "0,00"
            Me.DataGridView2.Rows(i).Cells(3).Value = "0,00"
        Next
        ' The single row of DataGridView3 holds two totals, and both are reset the same way.
        Me.DataGridView3.Rows(0).Cells(0).Value = "0,00"
        Me.DataGridView3.Rows(0).Cells(1).Value = "0,00"

        Me.TextBox23.Text = ""

        cancelladaticliente()


        ' Exit Sub keeps the normal path from running on into the error handler.
        Exit Sub

erroreSalvataggio:
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        Dim path As String = Application.StartupPath & "\Error.log"
        ' Appends one line per error with day/month/year, hour:minute, the error number, the line
        ' reported by Erl and the description; AppendAllText creates the file if it does not
        ' exist. Minutes are not zero-padded, so 9:05 is logged as 9:5.
        File.AppendAllText(path, Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

    End Sub


    ''' <summary>
    ''' Clears the customer picker text and the address, tax and code fields of the customer
    ''' section.
    ''' </summary>
    Private Sub cancelladaticliente()
        Me.ComboBox8.Text = ""
        Me.TextBox8.Text = ""
        Me.TextBox3.Text = ""
        Me.TextBox4.Text = ""
        Me.TextBox5.Text = ""
        Me.TextBox7.Text = ""
        Me.TextBox9.Text = ""


    End Sub
    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        ' Marking every key press handled stops typing, so the payment method can only be chosen
        ' from the list.
        e.Handled = True
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' Button6 runs the save, and it becomes usable only while both Button3 and Button5 are
        ' enabled; otherwise picking a payment method disables it.
        If Button3.Enabled = True And Button5.Enabled = True Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A new dialog is built on each click, so settings chosen earlier are not carried over.
        PrintDialog1 = New System.Windows.Forms.PrintDialog()
        PrintDialog1.ShowDialog()
    End Sub

    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo erroreSalvataggio:

        ' The shared connection is opened only if it is closed, so one already open is reused
        ' rather than opened again, which would throw.
        If (objConnection.State = ConnectionState.Closed) Then
            objConnection.Open()
        End If

        Dim objCommand3 As OleDbCommand
        Dim objReader3 As OleDbDataReader
        Dim strQuery3 As String
        Dim CodInternoE As String = ComboBox5.Text
        ' Doubling single quotes keeps the code inside the SQL string literal; for example AB'1
        ' becomes AB''1.
        CodInternoE = CodInternoE.Replace("'", "''")
        strQuery3 = "SELECT * FROM Materiale WHERE CodInterno='" & CodInternoE & "'"
        objCommand3 = New OleDbCommand(strQuery3, objConnection)
        objReader3 = objCommand3.ExecuteReader()
        ' Only the first matching row is used; if no article has this code, reading Item raises an
        ' error that the handler reports and logs.
        objReader3.Read()

        ' Column 1 fills TextBox11 and column 5 fills TextBox12, by position in Materiale; a null
        ' in either makes CStr fail and sends control to the handler.
        TextBox11.Text = CStr(objReader3.Item(1))
        TextBox12.Text = CStr(objReader3.Item(5))

        objReader3.Close()

        If (objConnection.State = ConnectionState.Open) Then
            objConnection.Close()
        End If
        Exit Sub

erroreSalvataggio:
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        Dim path As String = Application.StartupPath & "\Error.log"
        File.AppendAllText(path, Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' The confirmation shows once emettifattura returns, including when that call hit an error
        ' and only logged it.
        emettifattura()
        MsgBox("Ricevuta Fiscale modificata")
    End Sub

    Private Sub emettifattura()
        On Error GoTo erroreSalvataggio:

        Dim objCommand3 As OleDbCommand
        Dim objCommand5 As OleDbCommand
        Dim objReader3 As OleDbDataReader
        Dim strQuery3 As String
        Dim objCommand As New OleDbCommand
        Dim objReader As OleDbDataReader
        Dim da As OleDbDataAdapter
        Dim Query$
        Dim giornoCorrente%
        Dim mese$
        Dim anno%

        ' The connection is opened unconditionally here and closed again at the end or in the
        ' handler.
        objConnection.Open()
        objCommand.Connection = objConnection

        Dim oraria As Date = Now()

        Query = oraria.Date.Day   'Giorno
        giornoCorrente = CInt(Query)
        Query = oraria.Date.Month  'Mese
        mese = CStr(Query)
        Query = oraria.Date.Year 'Anno
        anno = CInt(Query)

        ' The number in ComboBox7 and the year in ComboBox1 identify the receipt, and the ID found
        ' here keys every later update, delete and insert. If no receipt matches, reading Item(0)
        ' fails and the save stops in the handler before anything is written.
        strQuery3 = "SELECT ID FROM RicevuteFiscali WHERE Numero=? AND Anno=?"
        objCommand5 = New OleDbCommand(strQuery3, objConnection)
        objCommand5.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand5.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objReader = objCommand5.ExecuteReader
        objReader.Read()
        Dim RicevuteFiscaliID As Integer = objReader.Item(0)
        objReader.Close()
        ' OleDb binds parameters by position, not by name, so the AddWithValue calls must follow
        ' the order of the question marks. GIORNO and the ID are concatenated into the text.
        Query = "UPDATE RicevuteFiscali SET (Numero=?,Giorno=" & GIORNO & ",Mese=?,Anno=?,Pagamento=?,ST=?,SIN=?,SIM=?) WHERE ID=" & RicevuteFiscaliID & ""
        objCommand = New OleDbCommand(Query, objConnection)
        objCommand.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand.Parameters.AddWithValue("@Mese", ComboBox9.Text)
        objCommand.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objCommand.Parameters.AddWithValue("@Pagamento", ComboBox4.Text)
        objCommand.Parameters.AddWithValue("@ST", TextBox15.Text)
        objCommand.Parameters.AddWithValue("@SIN", Me.TextBox16.Text)
        objCommand.Parameters.AddWithValue("@SIM", Me.TextBox17.Text)
        da = objCommand.ExecuteScalar
        Dim DittaI$
        Dim LastI$
        Dim StrI$
        Dim CapI$
        Dim CittaI$
        Dim ProvI$
        Dim PivaI$
        Dim CFI$
        Dim RegimeI$
        Dim LogoI$

        ' Only the first row of DatiFatture is read, and its columns 1 to 10 are copied in order
        ' as the issuer header of this receipt.
        Query = "SELECT * FROM DatiFatture"
        objCommand5 = New OleDbCommand(Query, objConnection)
        objReader = objCommand5.ExecuteReader

        objReader.Read()

        DittaI = objReader.Item(1).ToString
        LastI = objReader.Item(2).ToString
        StrI = objReader.Item(3).ToString
        CapI = objReader.Item(4).ToString
        CittaI = objReader.Item(5).ToString
        ProvI = objReader.Item(6).ToString
        PivaI = objReader.Item(7).ToString
        CFI = objReader.Item(8).ToString
        RegimeI = objReader.Item(9).ToString
        LogoI = objReader.Item(10).ToString

        objReader.Close()

        Query = "UPDATE IntestazioneRicevutaFiscale SET (Nome=?,Via=?,N=?,CAP=?,Citta=?,Stato=?,Piva=?,CF=?,Reg=?,Logo=?) WHERE Fattura=" & RicevuteFiscaliID & ""
        objCommand5 = New OleDbCommand(Query, objConnection)
        objCommand5.Parameters.AddWithValue("@Nome", DittaI)
        objCommand5.Parameters.AddWithValue("@Via", LastI)
        objCommand5.Parameters.AddWithValue("@N", StrI)
        objCommand5.Parameters.AddWithValue("@CAP", CapI)
        objCommand5.Parameters.AddWithValue("@Citta", CittaI)
        objCommand5.Parameters.AddWithValue("@Stato", ProvI)
        objCommand5.Parameters.AddWithValue("@Piva", PivaI)
        objCommand5.Parameters.AddWithValue("@CF", CFI)
        objCommand5.Parameters.AddWithValue("@Reg", RegimeI)
        objCommand5.Parameters.AddWithValue("@Logo", LogoI)
        da = objCommand5.ExecuteScalar

        ' Counts the Anagrafica rows with the ID that CLIENTE gives for the selected customer
        ' index, to learn whether the customer record still exists.
        Query = "SELECT count(*) FROM Anagrafica WHERE ID=" & Me.CLIENTE(Me.ComboBox8.SelectedIndex) & ""
        objCommand3 = New OleDbCommand(Query, objConnection)
        objReader3 = objCommand3.ExecuteReader()
        objReader3.Read()
        ' Exactly one row means the customer data comes from Anagrafica; any other count falls
        ' back to the values shown on the form.
        If objReader3.Item(0) = 1 Then
            Query = "SELECT * FROM Anagrafica WHERE ID=" & Me.CLIENTE(Me.ComboBox8.SelectedIndex) & ""
            objCommand5 = New OleDbCommand(Query, objConnection)
            objReader = objCommand5.ExecuteReader()
            objReader.Read()

            ' Read by the position of the Anagrafica columns, as InsRicevutaFiscale stores the
            ' customer: 1 RagioneSociale, 2 Cognome, 3 Nome, 4 CodiceFiscale, 7 ResCitta, 8 ResVia,
            ' 9 ResN, 10 ResCap, 11 ResStato, 17 Piva, 31 ResProvincia.
            Dim RagSoc As String = objReader.Item(1).ToString
            Dim Cognome As String = objReader.Item(2).ToString
            Dim Ditta As String = objReader.Item(3).ToString
            Dim Last As String = objReader.Item(8).ToString
            Dim Str As String = objReader.Item(9).ToString
            Dim Cap As String = objReader.Item(10).ToString
            Dim Citta As String = objReader.Item(7).ToString
            Dim Piva As String = objReader.Item(17).ToString
            Dim CF As String = objReader.Item(4).ToString
            Dim Prov As String = objReader.Item(31).ToString
            Dim Stato As String = objReader.Item(11).ToString
            objReader.Close()


            Dim Intestazione1
            Intestazione1 = ""
            ' Intestazione records the option chosen: "R" when RadioButton1 is checked, otherwise
            ' "CN".
            If Me.RadioButton1.Checked = True Then
                Intestazione1 = "R"
            Else
                Intestazione1 = "CN"
            End If

            ' RagSociale and Cognome are written too, so the receipt keeps the customer picked in the
            ' list and its reload selects that customer.
            strQuery3 = "UPDATE ClienteRicevutaFiscale SET (RagSociale=?,Cognome=?,Nome=?,Via=?,N=?,CAP=?,Città=?,Piva=?,CF=?,Stato=?,Prov=?,Intestazione=?)  WHERE Fattura=" & RicevuteFiscaliID & ""
            objCommand5 = New OleDbCommand(strQuery3, objConnection)
            objCommand5.Parameters.AddWithValue("@RagSociale", RagSoc)
            objCommand5.Parameters.AddWithValue("@Cognome", Cognome)
            objCommand5.Parameters.AddWithValue("@Nome", Ditta)
            objCommand5.Parameters.AddWithValue("@Via", Last)
            objCommand5.Parameters.AddWithValue("@N", Str)
            objCommand5.Parameters.AddWithValue("@CAP", Cap)
            objCommand5.Parameters.AddWithValue("@Citta", Citta)
            objCommand5.Parameters.AddWithValue("@Piva", Piva)
            objCommand5.Parameters.AddWithValue("@CF", CF)
            objCommand5.Parameters.AddWithValue("@Stato", Stato)
            objCommand5.Parameters.AddWithValue("@Prov", Prov)
            objCommand5.Parameters.AddWithValue("@Intestazione", CStr(Intestazione1))
            da = objCommand5.ExecuteScalar
        Else
            ' This path writes no RagSociale or Cognome, so those columns keep the values already
            ' stored for the receipt.
            MsgBox("I Dati del Cliente sono stati rimossi dal DataBase!" & vbCr & "La ricevuta fiscale sarà emessa con i dati visualizzati.", MsgBoxStyle.Exclamation)

            Dim Intestazione


            Intestazione = ""
            If Me.RadioButton1.Checked = True Then
                Intestazione = "R"
            Else
                Intestazione = "CN"
            End If

            strQuery3 = "UPDATE ClienteRicevutaFiscale SET (Nome=?,Via=?,N=?,CAP=?,Città=?,Piva=?,CF=?,Stato=?,Prov=?,Intestazione=?) WHERE Fattura=" & RicevuteFiscaliID & ""
            objCommand5 = New OleDbCommand(strQuery3, objConnection)
            objCommand5.Parameters.AddWithValue("@Nome", ComboBox1.Text)
            objCommand5.Parameters.AddWithValue("@Via", TextBox8.Text)
            objCommand5.Parameters.AddWithValue("@N", TextBox3.Text)
            objCommand5.Parameters.AddWithValue("@CAP", TextBox4.Text)
            objCommand5.Parameters.AddWithValue("@Citta", TextBox5.Text)
            objCommand5.Parameters.AddWithValue("@Piva", TextBox7.Text)
            objCommand5.Parameters.AddWithValue("@CF", TextBox9.Text)
            objCommand5.Parameters.AddWithValue("@Stato", TextBox18.Text)
            objCommand5.Parameters.AddWithValue("@Prov", TextBox22.Text)
            objCommand5.Parameters.AddWithValue("@Intestazione", CStr(Intestazione))
            da = objCommand5.ExecuteScalar

        End If

        ' Content rows are replaced rather than matched. All stored rows of this receipt are
        ' deleted and each grid row is then inserted, so rows removed in the grid also disappear
        ' from the database.
        Query = "DELETE FROM ContenutoRicevutaFiscale WHERE Fattura=" & RicevuteFiscaliID & ""
        objCommand = New OleDbCommand(Query, objConnection)
        da = objCommand.ExecuteScalar


        ' With an empty grid the receipt ends up with no content rows.
        For y = 0 To Me.DataGridView1.RowCount - 1
            Dim TextBox22caso As String
            Dim ivaind As Double
            Dim aliquotaiva As String
            Dim provv As String
            Dim Puni As String
            Dim Desc As String
            Dim Quant As String
            Dim Codice As String


            ' Cells as riempirighefattura fills them: 3 description, 0 unit, 1 quantity, 2 code,
            ' 4 unit price (also stored as Prez3, the price the load reads back), 6 rate, 7 discount.
            Desc = CStr(Me.DataGridView1.Rows(y).Cells(3).Value)
            provv = CStr(Me.DataGridView1.Rows(y).Cells(0).Value)
            Quant = CStr(Me.DataGridView1.Rows(y).Cells(1).Value)
            Puni = CStr(Me.DataGridView1.Rows(y).Cells(4).Value)
            Codice = CStr(Me.DataGridView1.Rows(y).Cells(2).Value)
            aliquotaiva = CStr(Me.DataGridView1.Rows(y).Cells(6).Value)
            TextBox22caso = CStr(Me.DataGridView1.Rows(y).Cells(7).Value)

            ' The rate text becomes a fraction, e.g. "22" becomes 0.22 and "0" or "Esente" 0.
            ivaind = Val(aliquotaiva) / 100

            strQuery3 = "INSERT INTO ContenutoRicevutaFiscale (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & RicevuteFiscaliID & ",?,?,?,?,?,?,?,?)"

            objCommand5 = New OleDbCommand(strQuery3, objConnection)
            ' If(x, "") turns a null cell into an empty string, so each text column gets a value
            ' instead of Nothing.
            objCommand5.Parameters.AddWithValue("@Descrizione", If(Desc, ""))
            objCommand5.Parameters.AddWithValue("@Un", If(provv, ""))
            objCommand5.Parameters.AddWithValue("@Quantita", If(Quant, ""))
            objCommand5.Parameters.AddWithValue("@PrezzoUni", If(Puni, ""))
            ' The rate is stored as the fraction computed above and turned to text with the
            ' current culture, so 0.22 can be written as "0,22".
            objCommand5.Parameters.AddWithValue("@AliquotaIVA", CStr(ivaind))
            objCommand5.Parameters.AddWithValue("@Sconto", If(TextBox22caso, ""))
            objCommand5.Parameters.AddWithValue("@CODICE", If(Codice, ""))
            objCommand5.Parameters.AddWithValue("@Prez3", If(Puni, ""))
            da = objCommand5.ExecuteScalar

        Next

        Dim Utenza As String

        If (objConnection.State = ConnectionState.Closed) Then
            objConnection.Open()
        End If

        ' The user name comes from TextBox6 of the Principale form. The log row stores today's
        ' date as text, the time as hour:minute without padding, and the receipt number and year.
        Utenza = Principale.TextBox6.Text
        strQuery3 = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (?,?,?,?);"
        objCommand3 = New OleDbCommand(strQuery3, objConnection)
        objCommand3.Parameters.AddWithValue("@Data", CStr(Now.Date))
        objCommand3.Parameters.AddWithValue("@Ora", Now.Hour & ":" & Now.Minute)
        objCommand3.Parameters.AddWithValue("@Testo", "Visualizzata la Ricevuta Fiscale N°" & ComboBox7.Text & " del " & Me.ComboBox1.Text)
        objCommand3.Parameters.AddWithValue("@Utente", Utenza)
        Dim da6 As OleDbDataAdapter = objCommand3.ExecuteScalar

        If (objConnection.State = ConnectionState.Open) Then
            objConnection.Close()
        End If

        objReader3.Close()

        If (objConnection.State = ConnectionState.Open) Then
            objConnection.Close()
        End If
        Exit Sub

erroreSalvataggio:
        ' The handler closes the connection first, so the next save can open it again. Statements
        ' that already ran stay applied, so an error inside the row loop can leave the receipt
        ' with only some of its rows.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        Dim path As String = Application.StartupPath & "\Error.log"
        File.AppendAllText(path, Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

    End Sub

    Private Sub TextBox15_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        ' Lets through digits, backspace (8) and comma (44), the decimal separator, and drops any
        ' other key, including the period.
        If Not IsNumeric(e.KeyChar) And Not (Asc(e.KeyChar) = 8) And Not (Asc(e.KeyChar) = 44) Then e.Handled = True
    End Sub

    Private Sub TextBox15_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        ' A click clears the "0,00" placeholder so the user types a fresh amount; any other value
        ' is kept.
        If TextBox15.Text = "0,00" Then
            TextBox15.Text = ""
        End If

    End Sub
    ''' <summary>
    ''' Same filter as TextBox15, for the second amount field.
    ''' </summary>
    Private Sub TextBox16_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        If Not IsNumeric(e.KeyChar) And Not (Asc(e.KeyChar) = 8) And Not (Asc(e.KeyChar) = 44) Then e.Handled = True
    End Sub

    Private Sub TextBox16_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        If TextBox16.Text = "0,00" Then
            TextBox16.Text = ""
        End If

    End Sub
    ''' <summary>
    ''' Same filter again, for the third amount field.
    ''' </summary>
    Private Sub TextBox17_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        If Not IsNumeric(e.KeyChar) And Not (Asc(e.KeyChar) = 8) And Not (Asc(e.KeyChar) = 44) Then e.Handled = True
    End Sub

    Private Sub TextBox17_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        If TextBox17.Text = "0,00" Then
            TextBox17.Text = ""
        End If


    End Sub


    Private Sub ComboBox1_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Picking a real year instead of the "Selezionare" prompt enables month selection, refills
        ' the months, clears and locks the number picker and empties the form, so nothing from the
        ' previously chosen year stays on screen.
        If ComboBox1.Text <> "Selezionare" Then
            ComboBox9.Enabled = True
            riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            cancellafattura()
        End If
    End Sub

End Class
