' Edits an invoice that is already stored and writes the changes back to an OleDb database through
' the shared objConnection. Picking a year in ComboBox1 resets the grids and supplier boxes.
' Button6 runs emettifattura, which finds the invoice ID from number and year, then does the
' following: it updates the invoice header, copies the company data and the supplier data into
' their per-invoice tables, replaces all content rows with the grid's rows, and logs the
' operation. Each of the three database methods has an error handler that shows a message and
' appends a line to Error.log in the startup folder. Small handlers restrict what can be typed
' into the amount boxes and ComboBox4.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class VisualFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Day value that emettifattura concatenates as a number into the FattureR update for the
    ''' Giorno column, rather than passing it as a parameter.
    ''' </summary>
    Dim GIORNO As Integer

    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox

    Private Sub cancellariga()
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
        TextBox14.Text = ""
        ComboBox2.Text = ""
        ComboBox3.Text = ""

    End Sub
    ''' <summary>
    ''' The result depends on the rows in order. The first row whose VAT cell (6) is "0" sets ARTIVA
    ''' to 1, shows the extra controls and stops the loop. Each earlier row sets ARTIVA back to 0.
    ''' For cells "22","0", ARTIVA ends at 1. For "22","10" it ends at 0. With an empty grid,
    ''' nothing changes.
    ''' </summary>
    Private Sub controlloartiva()
        For i = 0 To DataGridView1.RowCount - 1 Step 1
            If DataGridView1.Rows(i).Cells(6).Value = "0" Then
                ARTIVA = 1
                ComboBox6.Enabled = False
                ComboBox6.Visible = True
                TextBox13.Visible = True
                Label17.Visible = True
                Label18.Visible = True
                Exit For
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
    Private Sub Button8_Click(sender As System.Object, e As System.EventArgs) Handles Button8.Click
        Dim Result
        Result = MsgBox("Cancellare tutte le righe della fattura?", MsgBoxStyle.YesNo)
        If Result = vbYes Then cancellafattura()
    End Sub

    ''' <summary>
    ''' Resets the invoice to blank: it clears the rows, sets the four total rows and the two
    ''' summary cells to "0,00", then clears the supplier boxes. DataGridView2 must already have
    ''' four rows. Otherwise the error jumps to the handler, and the later steps, including
    ''' cancelladaticliente, are skipped.
    ''' </summary>
    Private Sub cancellafattura()
        On Error GoTo errore
        DataGridView1.Rows.Clear()
        For i As Integer = 0 To 3 Step 1
            DataGridView2.Rows(i).Cells(0).Value = "0,00"
            DataGridView2.Rows(i).Cells(2).Value = "0,00"
            DataGridView2.Rows(i).Cells(3).Value = "0,00"
        Next i
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        TextBox23.Text = ""
        cancelladaticliente()
        Exit Sub
errore:
        ' The log line has the form "day/month/year Ora:hour:minute - Error Number: ... Line:...
        ' in Form ... - Descrizione Tecnica: ...". For example, "5/3/2024 Ora:9:7 - ..." shows
        ' that fields are not zero-padded.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorso As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(percorso, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)

        Else
            Exit Sub
        End If
    End Sub

    Private Sub cancelladaticliente()
        ComboBox8.Text = ""
        TextBox8.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox7.Text = ""
        TextBox9.Text = ""
    End Sub


    ''' <summary>
    ''' Marks every key as handled, so the payment type can only be chosen from the list, not typed.
    ''' </summary>
    Private Sub ComboBox4_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Button6 (save changes) is enabled only while both Button3 and Button5 are enabled at the
    ''' moment a payment type is picked. It is not re-checked when those buttons change later.
    ''' </summary>
    Private Sub ComboBox4_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        If Button3.Enabled = True And Button5.Enabled = True Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        ' A new dialog replaces the field on each click, so settings chosen in an earlier click
        ' are not kept.
        PrintDialog1 = New PrintDialog
        PrintDialog1.ShowDialog()

    End Sub

    Private Sub ComboBox5_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo errore
        ' Opens the connection only when it is closed, so the lookup also works if another method
        ' left it open.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim strQuery As String
        Dim objCommand As OleDbCommand
        Dim objreader As OleDbDataReader
        Dim trova As String = ComboBox5.Text

        ' Finds the material by its external code and fills description and price from the first
        ' matching row, using column ordinals 1 and 4. If there is no match, Read returns False
        ' and reading objreader(1) raises an error that the handler below catches.
        strQuery = "SELECT * FROM Materiale WHERE CodEsterno=?"
        objCommand = New OleDbCommand(strQuery, objConnection)
        objCommand.Parameters.AddWithValue("?", trova)
        objreader = objCommand.ExecuteReader()
        objreader.Read()
        TextBox11.Text = objreader(1).ToString
        TextBox12.Text = objreader(4).ToString
        objreader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorso As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(percorso, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)

        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' The confirmation appears after emettifattura returns. Its handler does not rethrow, so the
    ''' message also follows a logged error.
    ''' </summary>
    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles Button6.Click
        emettifattura()
        MsgBox("Fattura modificata")

    End Sub
    Private Sub emettifattura()
        ' Runs as one ordered sequence on one connection: find the ID, update the header, copy
        ' company data, copy supplier data, replace the rows, then log. An error at any step jumps
        ' to the handler, and the steps already executed stay in the database.
        On Error GoTo errore
        Dim oggi As Date = Date.Now.Date ' giorno mese e anno attuale
        Dim giornoOggi As Integer = oggi.Day
        Dim mese As Integer = oggi.Month
        Dim anno As Integer = oggi.Year
        Dim data As Date
        Dim objCommand As New OleDbCommand
        ' Open is not guarded here. If the connection is already open, the call raises an error
        ' and the handler runs before anything is written.
        objConnection.Open()
        objCommand.Connection = objConnection
        Dim sqlstring As String
        Dim sqlagg As OleDbCommand
        Dim objDataSetQ As OleDb.OleDbDataAdapter
        ' Takes the ID of the first invoice matching the number in ComboBox7, the year in
        ' ComboBox1 and the Numerazione condition. If no invoice matches, res(0) fails and nothing
        ' is updated.
        sqlstring = "SELECT ID FROM FattureR WHERE Numero=? AND Anno=? AND Numerazione=''"
        Dim modifica As New OleDbCommand(sqlstring, objConnection)
        modifica.Parameters.AddWithValue("?", ComboBox7.Text)
        modifica.Parameters.AddWithValue("?", ComboBox1.Text)
        Dim res As OleDbDataReader = modifica.ExecuteReader
        res.Read()
        Dim fattura As Integer = res(0)
        res.Close()
        '#########################   UPDATE DÉLLA FATTURA    ################################
        sqlstring = "UPDATE FattureR SET (Numero=?,Giorno=" & GIORNO & ",Mese=?,Anno=?,Pagamento=?,ST=?,SIN=?,SIM=?) WHERE ID=" & fattura & ""
        Dim nuovonum = New OleDbCommand(sqlstring, objConnection)
        nuovonum.Parameters.AddWithValue("?", ComboBox7.Text)
        nuovonum.Parameters.AddWithValue("?", ComboBox9.Text)
        nuovonum.Parameters.AddWithValue("?", ComboBox1.Text)
        nuovonum.Parameters.AddWithValue("?", ComboBox4.Text)
        nuovonum.Parameters.AddWithValue("?", TextBox15.Text)
        nuovonum.Parameters.AddWithValue("?", TextBox16.Text)
        nuovonum.Parameters.AddWithValue("?", TextBox17.Text)
        objDataSetQ = nuovonum.ExecuteScalar
        '#########################    PRELEVAMENTO DATI SOCIETA    ##########################
        Dim qnome As String
        Dim qvia As String
        Dim qN As String
        Dim qcap As String
        Dim qcity As String
        Dim qstato As String
        Dim qpiva As String
        Dim qcf As String
        Dim qreg As String
        Dim qlogo As String
        ' Only the first row of DatiFatture is read. Columns 1 to 10 are taken by ordinal, so
        ' changing that table's column order changes what is copied into IntestazioneFatturaR.
        sqlstring = "SELECT * FROM DatiFatture"
        Dim DatiSoc = New OleDbCommand(sqlstring, objConnection)
        Dim selDatiSoc As OleDb.OleDbDataReader = DatiSoc.ExecuteReader()
        selDatiSoc.Read()
        qnome = selDatiSoc(1).ToString
        qvia = selDatiSoc(2).ToString
        qN = selDatiSoc(3).ToString
        qcap = selDatiSoc(4).ToString
        qcity = selDatiSoc(5).ToString
        qstato = selDatiSoc(6).ToString
        qpiva = selDatiSoc(7).ToString
        qcf = selDatiSoc(8).ToString
        qreg = selDatiSoc(9).ToString
        qlogo = selDatiSoc(10).ToString
        selDatiSoc.Close()
        '##########################    INTESTAZIONE FATTURA    ###############################
        sqlstring = "UPDATE IntestazioneFatturaR SET (Nome=?,Via=?,N=?,CAP=?,Citta=?,Stato=?,Piva=?,CF=?,Reg=?,Logo=?) WHERE Fattura=" & fattura & ""
        Dim IntFattt = New OleDbCommand(sqlstring, objConnection)
        IntFattt.Parameters.AddWithValue("?", qnome)
        IntFattt.Parameters.AddWithValue("?", qvia)
        IntFattt.Parameters.AddWithValue("?", qN)
        IntFattt.Parameters.AddWithValue("?", qcap)
        IntFattt.Parameters.AddWithValue("?", qcity)
        IntFattt.Parameters.AddWithValue("?", qstato)
        IntFattt.Parameters.AddWithValue("?", qpiva)
        IntFattt.Parameters.AddWithValue("?", qcf)
        IntFattt.Parameters.AddWithValue("?", qreg)
        IntFattt.Parameters.AddWithValue("?", qlogo)
        objDataSetQ = IntFattt.ExecuteScalar

        '################    CONTROLLO SE IL CLIENTE E' STATO CANCELLATO DAL DATABASE    #################
        sqlstring = "SELECT count(*) FROM Fornitori WHERE ID=" & If(ComboBox8.SelectedIndex < 0, 0, CLIENTE(ComboBox8.SelectedIndex)) & ""
        Dim nomeclie As New OleDbCommand(sqlstring, objConnection)
        Dim read As OleDbDataReader = nomeclie.ExecuteReader
        read.Read()
        If read(0) = 1 Then
            'ANAGRAFE SE PRESENTE
            sqlstring = "SELECT * FROM Fornitori WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""
            Dim clien = New OleDbCommand(sqlstring, objConnection)
            Dim clien1 As OleDb.OleDbDataReader = clien.ExecuteReader()
            clien1.Read()
            Dim qprov
            qnome = clien1(1).ToString
            qvia = clien1(2).ToString
            qN = clien1(3).ToString
            qcap = clien1(4).ToString
            qcity = clien1(5).ToString
            qpiva = clien1(6).ToString
            qcf = clien1(7).ToString
            qprov = clien1(31).ToString
            qstato = clien1(11).ToString
            clien1.Close()
            'UPDATE FATTURA SE CLIENTE PRESENTE
            Dim citp As Object = ""
            ' Intestazione is "R" when RadioButton1 is checked, otherwise "CN". The value is
            ' concatenated into the SQL text instead of being bound as a parameter.
            If RadioButton1.Checked = True Then
                citp = "R"
            Else
                citp = "CN"
            End If
            sqlstring = "UPDATE ClienteFatturaR SET (Nome=?,Via=?,N=?,CAP=?,Città=?,Piva=?,CF=?,Stato=?,Prov=?,Intestazione=" & citp & ")  WHERE Fattura=" & fattura & ""
            Dim clifatt = New OleDbCommand(sqlstring, objConnection)
            clifatt.Parameters.AddWithValue("?", qnome)
            clifatt.Parameters.AddWithValue("?", qvia)
            clifatt.Parameters.AddWithValue("?", qN)
            clifatt.Parameters.AddWithValue("?", qcap)
            clifatt.Parameters.AddWithValue("?", qcity)
            clifatt.Parameters.AddWithValue("?", qpiva)
            clifatt.Parameters.AddWithValue("?", qcf)
            clifatt.Parameters.AddWithValue("?", qstato)
            clifatt.Parameters.AddWithValue("?", qprov)
            objDataSetQ = clifatt.ExecuteScalar
        Else
            ' The user is warned before the form's boxes are saved in place of the deleted
            ' database record.
            MsgBox("I Dati del Cliente sono stati rimossi dal DataBase!" & vbCr & "La fattura sarà emessa con i dati visualizzati.", MsgBoxStyle.Exclamation)
            Dim citp As Object = ""
            If RadioButton1.Checked = True Then
                citp = "R"
            Else
                citp = "CN"
            End If
            ' The shown supplier goes to this received invoice's row, each box to its own column.
            sqlstring = "UPDATE ClienteFatturaR SET (Nome=?,Via=?,N=?,CAP=?,Città=?,Piva=?,CF=?,Stato=?,Provincia=?,Intestazione='" & citp & "') WHERE Fattura=" & fattura & ""
            Dim clifatt = New OleDbCommand(sqlstring, objConnection)
            clifatt.Parameters.AddWithValue("?", TextBox21.Text)
            clifatt.Parameters.AddWithValue("?", TextBox4.Text)
            clifatt.Parameters.AddWithValue("?", TextBox5.Text)
            clifatt.Parameters.AddWithValue("?", TextBox7.Text)
            clifatt.Parameters.AddWithValue("?", TextBox3.Text)
            clifatt.Parameters.AddWithValue("?", TextBox8.Text)
            clifatt.Parameters.AddWithValue("?", TextBox9.Text)
            clifatt.Parameters.AddWithValue("?", TextBox18.Text)
            clifatt.Parameters.AddWithValue("?", TextBox22.Text)
            objDataSetQ = clifatt.ExecuteScalar


        End If

        '##################################################################################

        '##############   CANCELLAZIONE RIGHE DA MODIFICARE #########################
        sqlstring = "DELETE FROM ContenutoFatturaR WHERE Fattura=" & fattura & ""
        Dim contFatt = New OleDbCommand(sqlstring, objConnection)
        objDataSetQ = contFatt.ExecuteScalar
        '########################   ISERIMENTO RIGHE CORRETTE ##########################
        Dim txtdesc As String
        Dim txtq As String
        Dim txtprez As String
        Dim txtimp As String
        Dim txtcod As String
        Dim Txtdestext As String
        Dim txtpercentuale As String
        ' Each row takes its own rate from its VAT cell, so "22" gives 0.22 and the "0" of an
        ' exempt row gives 0; the four checks below give the same values.
        Dim txtsconto As Double
        For i As Integer = 0 To DataGridView1.RowCount - 1 Step 1

            txtdesc = DataGridView1.Rows(i).Cells(3).Value
            txtimp = DataGridView1.Rows(i).Cells(0).Value
            txtprez = DataGridView1.Rows(i).Cells(1).Value
            txtq = DataGridView1.Rows(i).Cells(2).Value
            txtcod = DataGridView1.Rows(i).Cells(4).Value
            txtpercentuale = DataGridView1.Rows(i).Cells(6).Value
            Txtdestext = DataGridView1.Rows(i).Cells(7).Value

            ' The string-to-number conversion of txtpercentuale happens here, before any of the
            ' checks below. For example, "10" gives 10 / 100 = 0.1, and the check then assigns 0.1
            ' again.
            txtsconto = txtpercentuale / 100
            If txtpercentuale = "4" Then
                txtsconto = 0.04
            End If
            If txtpercentuale = "10" Then
                txtsconto = 0.1
            End If
            If txtpercentuale = "20" Then
                txtsconto = 0.2
            End If
            If txtpercentuale = "Esente" Then
                txtsconto = 0.0
            End If

            ' The invoice ID is concatenated into the text. The eight values that follow fill the
            ' placeholders strictly in order, so each AddWithValue position decides which column
            ' it lands in.
            sqlstring = "INSERT INTO ContenutoFatturaR (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & fattura & ",?,?,?,?,?,?,?,?)"
            Dim nuovacont = New OleDbCommand(sqlstring, objConnection)
            ' If(value, "") turns an empty grid cell (Nothing) into an empty string, so the insert
            ' gets a value for every placeholder.
            nuovacont.Parameters.AddWithValue("?", If(txtdesc, ""))
            nuovacont.Parameters.AddWithValue("?", If(txtimp, ""))
            nuovacont.Parameters.AddWithValue("?", If(txtprez, ""))
            nuovacont.Parameters.AddWithValue("?", If(txtcod, ""))
            nuovacont.Parameters.AddWithValue("?", CStr(txtsconto))
            nuovacont.Parameters.AddWithValue("?", If(Txtdestext, ""))
            ' The code (cell 2) and the shown price go to CODICE and Prez3, which loading the
            ' invoice reads.
            nuovacont.Parameters.AddWithValue("?", If(DataGridView1.Rows(i).Cells(2).Value, ""))
            nuovacont.Parameters.AddWithValue("?", If(txtcod, ""))
            objDataSetQ = nuovacont.ExecuteScalar
        Next

        '#######################   INSERIMENTO OPERAZIONE NELLO STORICO #####################
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim utente As String = Principale.TextBox6.Text
        ' Date and time go into the SQL text as strings. Hour and minute are not padded, so 9:05
        ' is stored as "9:5". The date text follows the machine's culture.
        sqlstring = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "',?,?);"
        Dim inserisci = New OleDbCommand(sqlstring, objConnection)
        ' The log text names the invoice by the number in ComboBox7 and the year in ComboBox1,
        ' which are the same values used to find its ID.
        inserisci.Parameters.AddWithValue("?", "Modificata la Fattura N°" & ComboBox7.Text & " del " & ComboBox1.Text)
        inserisci.Parameters.AddWithValue("?", utente)
        objDataSetQ = inserisci.ExecuteScalar
        '##################################################################################
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        ' Closes the reader from the supplier count, the last resource still open. The connection
        ' is checked again after it.
        read.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        Exit Sub
errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorso As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(percorso, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)

        Else
            Exit Sub
        End If
    End Sub

    Private Sub TextBox15_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        ' Accepts only digits, backspace (8) and comma (44), so an amount such as "12,50" can be
        ' typed but "12.50" cannot.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox15_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        ' The "0,00" placeholder is cleared on click so the user types into an empty box. Any
        ' other value is left as it is.
        If TextBox15.Text = "0,00" Then
            TextBox15.Text = ""
        End If

    End Sub

    Private Sub TextBox16_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox16_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        ' The same placeholder clearing as in TextBox15, applied to the second amount box.
        If TextBox16.Text = "0,00" Then
            TextBox16.Text = ""
        End If
    End Sub

    Private Sub TextBox17_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox17_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        ' The same placeholder clearing as in TextBox15, applied to the third amount box.
        If TextBox17.Text = "0,00" Then
            TextBox17.Text = ""
        End If
    End Sub


    ''' <summary>
    ''' Choosing a real year, that is, anything but the "Selezionare" prompt, enables the month list
    ''' and fills it. It then clears and disables the number list and calls cancellafattura, so rows
    ''' loaded for another year are not kept.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged


        If ComboBox1.Text <> "Selezionare" Then
            ComboBox9.Enabled = True
            riempimesi()

            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            cancellafattura()
        End If
    End Sub
End Class
