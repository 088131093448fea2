' Edits a saved quote on this form. Helpers clear the entry and customer fields, key filters limit
' what three numeric boxes and the ComboBox4 list accept, a code lookup fills the line fields, and
' Button6 rewrites the quote in the OleDb database. Saving finds the quote's ID from its number
' and year, updates the header, copies the header data from DatiPreventivi and the customer data
' from Anagrafica or the form, replaces every line with the rows of DataGridView1, and logs the
' action. The shared objConnection is opened and closed inside each database method, and errors go
' to one handler pattern that shows a message and appends to Error.log.
Imports MySql.Data.MySqlClient
Imports System.Windows.Forms.TextBox
Imports System.Windows.Forms.ComboBox
Imports System.Data.OleDb
Imports System.Windows
Imports IMAPI_CDBurner
Imports System.Net.Mail
Imports System.IO

Partial Public Class VisualPreventivo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Empties the line entry fields so the next row starts blank. The grid and the totals are left
    ''' untouched.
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
    ''' Sets ARTIVA to 1 and shows ComboBox6, TextBox13 and the two labels (with ComboBox6 locked)
    ''' as soon as any row has "0" in column 6, the rate column that emettifattura saves. Otherwise
    ''' every row resets them, so after the loop ARTIVA is 0 and they are hidden. An empty grid runs
    ''' no iteration and leaves ARTIVA and the controls as they were.
    ''' </summary>
    Private Sub controlloartiva()
        For i As Integer = 0 To DataGridView1.RowCount - 1
            If DataGridView1.Rows(i).Cells(6).Value = "0" Then
                ARTIVA = 1
                ComboBox6.Enabled = False
                ComboBox6.Visible = True
                TextBox13.Visible = True
                Label17.Visible = True
                Label18.Visible = True
                ' Leaving at the first match keeps later rows from resetting ARTIVA back to 0.
                Exit Sub
            Else
                ARTIVA = 0
                ComboBox6.Enabled = True
                ComboBox6.Visible = False
                TextBox13.Visible = False
                Label17.Visible = False
                Label18.Visible = False
            End If
        Next i
    End Sub
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        ' Confirmation is needed because cancellafattura throws away the lines, totals and
        ' customer fields without saving anything.
        If MsgBox("Cancellare tutte le righe del preventivo?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            cancellafattura()
        End If
    End Sub
    ''' <summary>
    ''' Resets the form to an empty quote: no lines, "0,00" in the totals grids and blank customer
    ''' fields. DataGridView2 must already hold at least four rows and DataGridView3 at least one;
    ''' with fewer, the row index throws and the handler logs it.
    ''' </summary>
    Private Sub cancellafattura()
        On Error GoTo ErrorHandler
        DataGridView1.Rows.Clear()
        ' Cells 0, 2 and 3 of rows 0 to 3 are reset, while cell 1 keeps its value.
        For i As Integer = 0 To 3
            DataGridView2.Rows(i).Cells(0).Value = "0,00"
            DataGridView2.Rows(i).Cells(2).Value = "0,00"
            DataGridView2.Rows(i).Cells(3).Value = "0,00"
        Next i
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        TextBox23.Text = ""
        cancelladaticliente()
' Normal flow also falls through to this label. Err.Number is then 0 and the method leaves
' quietly. After a real error it shows a message and appends one line to Error.log beside the
' executable, with the date as day/month/year and the time as hour:minute without zero padding, so
' five past nine is written 9:5.
ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString() & " in Form " & Me.Name.ToString & ControlChars.NewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sFile As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            File.AppendAllText(sFile, System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
            Exit Sub
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' Clears the customer combo and six customer text boxes. TextBox21, TextBox18 and TextBox22,
    ''' which emettifattura saves when the customer is not found in Anagrafica, keep their text.
    ''' </summary>
    Private Sub cancelladaticliente()
        ComboBox8.Text = ""
        TextBox8.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox7.Text = ""
        TextBox9.Text = ""
    End Sub
    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        e.Handled = True ' don't allow any other entries 
    End Sub
    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' Button6 is enabled or disabled only when a value is picked in ComboBox4, the combo saved
        ' as Pagamento. Later changes to Button3 or Button5 do not update it.
        If (Button3.Enabled = True) And (Button5.Enabled = True) Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A new dialog on each click starts from default settings. The ShowDialog result is not
        ' read, and nothing is printed here.
        PrintDialog1 = New PrintDialog()
        PrintDialog1.ShowDialog()
    End Sub
    ''' <summary>
    ''' Fills the line entry from the Materiale row whose CodInterno equals the chosen code: column
    ''' 1 goes to TextBox11 and column 5 to TextBox12.
    ''' </summary>
    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo ErrorHandler
        ' The empty Then branch means an already open connection is used as it is; only a closed
        ' one is opened.
        If Not objConnection.State = ConnectionState.Closed Then
        Else
            objConnection.Open()
        End If
        Dim objCommand As OleDbCommand
        Dim objDataReader As OleDbDataReader
        Dim strSQL As String
        Dim CODICE As String
        CODICE = ComboBox5.Text
        strSQL = "SELECT * FROM Materiale WHERE CodInterno=?"
        objCommand = New OleDbCommand(strSQL, objConnection)
        objCommand.Parameters.AddWithValue("@CodInterno", CODICE)
        objDataReader = objCommand.ExecuteReader()
        ' Only the first match is read. With no match, Read returns False and Item throws, which
        ' jumps to the handler and leaves both text boxes unchanged.
        objDataReader.Read()
        TextBox11.Text = objDataReader.Item(1).ToString
        TextBox12.Text = objDataReader.Item(5).ToString
        objDataReader.Close()
        ' The connection is closed whether or not it was open on entry, so callers cannot count on
        ' it staying open.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' Same fall-through handler as in cancellafattura.
ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString() & " in Form " & Me.Name.ToString & ControlChars.NewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sFile As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            File.AppendAllText(sFile, System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
            Exit Sub
        End If
        Exit Sub
    End Sub
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        emettifattura()
        MsgBox("Preventivi modificata")
    End Sub
    ''' <summary>
    ''' Saves the edited quote over its stored copy. The quote is identified by its number in
    ''' ComboBox7 and its year in ComboBox1. Each table is then written for that ID in a fixed
    ''' order: the Preventivi header, the IntestazionePreventivi copy, the ClientePreventivo copy,
    ''' the ContenutoPreventivo lines, and finally an Operazioni log row. Every statement runs on
    ''' its own, so an error stops the sequence at that step while the earlier writes stay.
    ''' </summary>
    Private Sub emettifattura()
        Dim Valore As Double
        On Error GoTo ErrorHandler
        Dim ID As Integer
        Dim objCommand As OleDbCommand = New OleDbCommand()
        ' Open is called without a state check, so the connection must be closed on entry. An open
        ' connection makes Open throw, and the save goes straight to the handler.
        objConnection.Open()
        objCommand.Connection = objConnection
        Dim strSQL As String
        Dim objCommand8 As OleDbCommand
        Dim numero As OleDbDataAdapter
        Dim SCONTI As String
        Dim objCommand11 As OleDbCommand
        Dim GIORNO_1 As Integer
        Dim MESSI_1 As Integer
        Dim ANNO_1 As Integer
        Dim oggi As DateTime = DateTime.Now.Date
        GIORNO_1 = oggi.Day
        MESSI_1 = oggi.Month
        ANNO_1 = oggi.Year
        strSQL = "SELECT ID FROM Preventivi WHERE Numero=? AND Anno=?"
        Dim objCommand12 As OleDbCommand
        Dim objDataReader12 As OleDbDataReader
        objCommand12 = New OleDbCommand(strSQL, objConnection)
        objCommand12.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand12.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objDataReader12 = objCommand12.ExecuteReader()
        objDataReader12.Read()
        ' One row is expected. With none, Item throws before anything is written; with several,
        ' only the first ID is used.
        ID = objDataReader12.Item(0)
        objDataReader12.Close()

        ' OleDb binds ? marks by position, so the seven parameters below must stay in this order.
        ' Giorno is not a parameter: the value of GIORNO is joined into the text.
        strSQL = "UPDATE Preventivi SET Numero=?,Giorno=" & GIORNO & ",Mese=?,Anno=?,Pagamento=?,ST=?,SIN=?,SIM=? WHERE ID=" & ID & ""
        objCommand8 = New OleDbCommand(strSQL, objConnection)
        objCommand8.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand8.Parameters.AddWithValue("@Mese", ComboBox9.Text)
        objCommand8.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objCommand8.Parameters.AddWithValue("@Pagamento", ComboBox4.Text)
        objCommand8.Parameters.AddWithValue("@ST", TextBox15.Text)
        objCommand8.Parameters.AddWithValue("@SIN", TextBox16.Text)
        objCommand8.Parameters.AddWithValue("@SIM", TextBox17.Text)
        ' ExecuteScalar on an UPDATE returns Nothing, so numero stays Nothing and the call only
        ' runs the statement. The same holds for every later write that assigns its result to an
        ' adapter variable.
        numero = objCommand8.ExecuteScalar
        ' Only the first row of DatiPreventivi is read, and its columns 1 to 10 are copied onto
        ' this quote. An empty table makes Item throw.
        strSQL = "SELECT * FROM DatiPreventivi"
        objCommand11 = New OleDbCommand(strSQL, objConnection)
        Dim objDataReader11 As OleDbDataReader
        objDataReader11 = objCommand11.ExecuteReader()
        objDataReader11.Read()
        Dim Nome As String
        Dim Via As String
        Dim Cap As String
        Dim Città As String
        Dim Stato As String
        Dim Piva As String
        Dim cf As String
        Dim N As String
        Dim Reg As String
        Dim Foto As String
        Nome = objDataReader11.Item(1).ToString
        Via = objDataReader11.Item(2).ToString
        N = objDataReader11.Item(3).ToString
        Cap = objDataReader11.Item(4).ToString
        Città = objDataReader11.Item(5).ToString
        Stato = objDataReader11.Item(6).ToString
        Piva = objDataReader11.Item(7).ToString
        cf = objDataReader11.Item(8).ToString
        Reg = objDataReader11.Item(9).ToString
        Foto = objDataReader11.Item(10).ToString
        objDataReader11.Close()
        ' This is an UPDATE only. If IntestazionePreventivi has no row for this ID, nothing is
        ' written and no error is raised.
        strSQL = "UPDATE IntestazionePreventivi SET Nome=?,Via=?,N=?,CAP=?,Citta=?,Stato=?,Piva=?,CF=?,Reg=?,Logo=? WHERE Fattura=" & ID & ""
        Dim objCommand10 As OleDbCommand
        Dim numero3 As OleDbDataAdapter
        objCommand10 = New OleDbCommand(strSQL, objConnection)
        objCommand10.Parameters.AddWithValue("@Nome", Nome)
        objCommand10.Parameters.AddWithValue("@Via", Via)
        objCommand10.Parameters.AddWithValue("@N", N)
        objCommand10.Parameters.AddWithValue("@CAP", Cap)
        objCommand10.Parameters.AddWithValue("@Citta", Città)
        objCommand10.Parameters.AddWithValue("@Stato", Stato)
        objCommand10.Parameters.AddWithValue("@Piva", Piva)
        objCommand10.Parameters.AddWithValue("@CF", cf)
        objCommand10.Parameters.AddWithValue("@Reg", Reg)
        objCommand10.Parameters.AddWithValue("@Logo", Foto)
        numero3 = objCommand10.ExecuteScalar

        ' CLIENTE must stay parallel to the items of ComboBox8. With no selection no customer is
        ' found; a SelectedIndex beyond the array throws here.
        strSQL = "SELECT count(*) FROM Anagrafica WHERE ID=" & If(ComboBox8.SelectedIndex < 0, 0, CLIENTE(ComboBox8.SelectedIndex)) & ""

        Dim objCommand15 As OleDbCommand
        Dim objDataReader15 As OleDbDataReader
        objCommand15 = New OleDbCommand(strSQL, objConnection)
        objDataReader15 = objCommand15.ExecuteReader()
        objDataReader15.Read()
        ' Only a count of exactly 1 takes the Anagrafica branch. Any other count saves the
        ' customer fields shown on the form instead.
        If objDataReader15.Item(0) = 1 Then

            Dim objCommand13 As OleDbCommand
            Dim objCommand1 As OleDbCommand
            Dim objDataReader1 As OleDbDataReader
            Dim Prov As Object
            Dim numero2 As OleDbDataAdapter
            ' The same customer row is read again, this time with all its columns.
            strSQL = "SELECT * FROM Anagrafica WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""
            objCommand1 = New OleDbCommand(strSQL, objConnection)
            objDataReader1 = objCommand1.ExecuteReader()
            objDataReader1.Read()
            Nome = objDataReader1.Item(3).ToString
            Via = objDataReader1.Item(8).ToString
            N = objDataReader1.Item(9).ToString
            Cap = objDataReader1.Item(10).ToString
            Città = objDataReader1.Item(7).ToString
            Piva = objDataReader1.Item(17).ToString
            cf = objDataReader1.Item(4).ToString
            ' Anagrafica is read by column position (3 Nome, 4 CodiceFiscale, 7 ResCitta, 8 ResVia,
            ' 9 ResN, 10 ResCap, 11 ResStato, 17 Piva, 31 ResProvincia). Its column order differs
            ' from DatiPreventivi, so the two tables cannot share one mapping.
            Prov = objDataReader1.Item(31).ToString
            Stato = objDataReader1.Item(11).ToString
            Dim RagSoc As String = objDataReader1.Item(1).ToString
            Dim Cognome As String = objDataReader1.Item(2).ToString
            objDataReader1.Close()
            Dim INT As Object
            INT = ""
            If RadioButton1.Checked = True Then
                INT = "R"
            Else
                INT = "CN"
            End If
            ' The form branch below writes this same statement, so its ten ? marks and the
            ' parameter order must change together in both places.
            strSQL = "UPDATE ClientePreventivo SET Nome=?,Via=?,N=?,CAP=?,Città=?,Piva=?,CF=?,Stato=?,Prov=?,Intestazione=? WHERE Fattura=" & ID & ""
            objCommand13 = New OleDbCommand(strSQL, objConnection)
            objCommand13.Parameters.AddWithValue("@Nome", Nome)
            objCommand13.Parameters.AddWithValue("@Via", Via)
            objCommand13.Parameters.AddWithValue("@N", N)
            objCommand13.Parameters.AddWithValue("@CAP", Cap)
            objCommand13.Parameters.AddWithValue("@Citta", Città)
            objCommand13.Parameters.AddWithValue("@Piva", Piva)
            objCommand13.Parameters.AddWithValue("@CF", cf)
            objCommand13.Parameters.AddWithValue("@Stato", Stato)
            objCommand13.Parameters.AddWithValue("@Prov", Prov)
            objCommand13.Parameters.AddWithValue("@Intestazione", INT)
            numero2 = objCommand13.ExecuteScalar
            ' The quote takes the name of the customer picked in the list, so its reload selects that customer.
            objCommand13 = New OleDbCommand("UPDATE ClientePreventivo SET RagSociale=?,Cognome=? WHERE Fattura=?", objConnection)
            objCommand13.Parameters.AddWithValue("@RagSociale", RagSoc)
            objCommand13.Parameters.AddWithValue("@Cognome", Cognome)
            objCommand13.Parameters.AddWithValue("@Fattura", ID)
            numero2 = objCommand13.ExecuteScalar
        Else
            MsgBox("I Dati del Cliente sono stati rimossi dal DataBase!" & vbCr & "Il preventivo sarà emessa con i dati visualizzati.", MsgBoxStyle.Exclamation)
            Dim objCommand13 As OleDbCommand
            Dim numero4 As OleDbDataAdapter
            Dim INT As Object
            INT = ""
            If RadioButton1.Checked = True Then
                INT = "R"
            Else
                INT = "CN"
            End If
            ' The form fields fill the ten columns: TextBox21 as Nome, TextBox18 as Stato and
            ' TextBox22 as Prov, besides the customer boxes. RagSociale and Cognome are not
            ' written, so they keep the values the quote already had.
            strSQL = "UPDATE ClientePreventivo SET Nome=?,Via=?,N=?,CAP=?,Città=?,Piva=?,CF=?,Stato=?,Prov=?,Intestazione=? WHERE Fattura=" & ID & ""
            objCommand13 = New OleDbCommand(strSQL, objConnection)
            objCommand13.Parameters.AddWithValue("@Nome", TextBox21.Text)
            objCommand13.Parameters.AddWithValue("@Via", TextBox4.Text)
            objCommand13.Parameters.AddWithValue("@N", TextBox5.Text)
            objCommand13.Parameters.AddWithValue("@CAP", TextBox7.Text)
            objCommand13.Parameters.AddWithValue("@Citta", TextBox3.Text)
            objCommand13.Parameters.AddWithValue("@Piva", TextBox8.Text)
            objCommand13.Parameters.AddWithValue("@CF", TextBox9.Text)
            objCommand13.Parameters.AddWithValue("@Stato", TextBox18.Text)
            objCommand13.Parameters.AddWithValue("@Prov", TextBox22.Text)
            objCommand13.Parameters.AddWithValue("@Intestazione", INT)
            numero4 = objCommand13.ExecuteScalar
        End If
        ' All stored lines are deleted first and the grid is inserted again, so rows removed in
        ' the grid disappear and the saved order follows the grid. If an insert fails, the rows
        ' before it remain and the rest are missing.
        strSQL = "DELETE FROM ContenutoPreventivo WHERE Fattura=" & ID & ""
        Dim objCommand9 As OleDbCommand
        Dim dataadapterdett As OleDbDataAdapter
        objCommand9 = New OleDbCommand(strSQL, objConnection)
        dataadapterdett = objCommand9.ExecuteScalar
        'INSERISCO IL CONTENUTO DEL PREVENTIVO
        For i As Integer = 0 To DataGridView1.RowCount - 1
            Dim id1 As String
            ' Which grid cell lands in which column is set by the order of the AddWithValue calls
            ' below, not by these variable names.
            id1 = DataGridView1.Rows(i).Cells(3).Value
            Dim UM As String
            Dim QT As String
            Dim PU As String
            Dim DESCR As String
            Dim AL As String
            UM = DataGridView1.Rows(i).Cells(0).Value
            QT = DataGridView1.Rows(i).Cells(1).Value
            PU = DataGridView1.Rows(i).Cells(2).Value
            DESCR = DataGridView1.Rows(i).Cells(4).Value
            AL = DataGridView1.Rows(i).Cells(6).Value
            SCONTI = DataGridView1.Rows(i).Cells(7).Value
            ' The rate text becomes a fraction: "22" gives 0.22 and "Esente" gives 0.
            Valore = Val(AL) / 100
            ' ID is concatenated into the text. The eight ? marks take the eight values below in
            ' order, and a Nothing cell is sent as an empty string.
            strSQL = "INSERT INTO ContenutoPreventivo (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & ID & ",?,?,?,?,?,?,?,?)"
            Dim objCommand3 As OleDbCommand
            Dim dataadapterdett1 As OleDbDataAdapter
            objCommand3 = New OleDbCommand(strSQL, objConnection)
            ' Positional binding gives Descrizione from cell 3, Un from cell 0, Quantità from cell
            ' 1, PrezzoUni from cell 4, AliquotaIVA from the rate, Sconto from cell 7, CODICE from
            ' cell 2 and Prez3 from cell 4. The @ names are ignored.
            objCommand3.Parameters.AddWithValue("@Descrizione", If(id1, ""))
            objCommand3.Parameters.AddWithValue("@Un", If(UM, ""))
            objCommand3.Parameters.AddWithValue("@Quantita", If(QT, ""))
            objCommand3.Parameters.AddWithValue("@PrezzoUni", If(DESCR, ""))
            ' CStr formats with the current culture, so 0.22 is sent as "0,22" under an Italian
            ' locale.
            objCommand3.Parameters.AddWithValue("@AliquotaIVA", CStr(Valore))
            objCommand3.Parameters.AddWithValue("@Sconto", If(SCONTI, ""))
            objCommand3.Parameters.AddWithValue("@CODICE", If(PU, ""))
            objCommand3.Parameters.AddWithValue("@Prez3", If(DESCR, ""))
            dataadapterdett1 = objCommand3.ExecuteScalar
        Next
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim utente As String = Principale.TextBox6.Text
        ' Data and Ora are joined into the text as quoted literals. Now.Date becomes the current
        ' culture's short date, because VB leaves out a midnight time when turning a date into
        ' text. The hour and minute are not padded, so 9:05 is stored as '9:5'.
        strSQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "',?,?);"
        Dim objCommand2 As OleDbCommand
        Dim dataadapterdett2 As OleDbDataAdapter
        objCommand2 = New OleDbCommand(strSQL, objConnection)
        objCommand2.Parameters.AddWithValue("@Testo", "Eliminata il preventivo N°" & ComboBox7.Text & " del " & ComboBox1.Text)
        objCommand2.Parameters.AddWithValue("@Utente", utente)
        dataadapterdett2 = objCommand2.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' The Anagrafica count reader stays open across all the writes above and is closed only
        ' here.
        objDataReader15.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' Same fall-through handler as in cancellafattura.
ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString() & " in Form " & Me.Name.ToString & ControlChars.NewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sFile As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            File.AppendAllText(sFile, System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
            Exit Sub
        End If
        Exit Sub
    End Sub
    Private Sub TextBox15_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        ' Only digits, backspace (code 8) and the comma (code 44), the decimal mark of the "0,00"
        ' placeholder, get through. A period or a letter is dropped.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox15_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        ' Clears the "0,00" placeholder on a mouse click so typing does not append to it. Reaching
        ' the box with Tab leaves the placeholder in place.
        If TextBox15.Text = "0,00" Then
            TextBox15.Text = ""
        End If
    End Sub
    Private Sub TextBox16_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        ' Same filter as TextBox15.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox16_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        ' Same placeholder clearing as TextBox15.
        If TextBox16.Text = "0,00" Then
            TextBox16.Text = ""
        End If
    End Sub
    Private Sub TextBox17_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        ' Same filter as TextBox15.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox17_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        ' Same placeholder clearing as TextBox15.
        If TextBox17.Text = "0,00" Then
            TextBox17.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Picking any year other than the "Selezionare" prompt enables the month list and calls
    ''' riempimesi. It also empties and locks the number list and discards the loaded quote through
    ''' cancellafattura without the confirmation Button8 asks for.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        If Not ComboBox1.Text = "Selezionare" Then
            ComboBox9.Enabled = True
            riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            Call cancellafattura()
        End If
    End Sub
End Class
