' Edits a received invoice that is already registered, and drives the year and month pickers and
' the amount boxes of the same form. emettifattura finds the invoice ID from the selected number
' and year, considering only rows with an empty Numerazione. It then rewrites, in order, the
' invoice row, the issuer header copied from DatiFatture, the counterpart block taken from
' Fornitori or from the on-screen fields, the line items rebuilt from DataGridView1, the matching
' Protocollo entry and an Operazioni log record. Every step goes through the shared objConnection,
' which each routine opens when it is closed. Picking a year in ComboBox1 refills ComboBox9 with
' that year's months through riempimesi, and the KeyPress handlers limit the three amount boxes to
' input that CDbl can read later.
Imports System.Data.OleDb
Imports System.IO
Partial Public Class ModFatturaR
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Day, month and year written into the invoice row. Here only GIORNO is assigned, from
    ''' TextBox1 when it is filled, so MESER and ANNOR keep whatever value other code of the class
    ''' gave them, or zero by default.
    ''' </summary>
    Dim GIORNO, MESER, ANNOR As Integer
    ''' <summary>
    ''' Saves the form's edits to the selected invoice. Statements run one by one with no
    ''' transaction, so when On Error jumps to scrivierrore, whatever already executed stays in the
    ''' database.
    ''' </summary>
    Private Sub emettifattura()
        On Error GoTo scrivierrore

        ' Value stored in Pagata: NO unless CheckBox4 is ticked.
        Dim kk As String = "NO"
        Dim cmod As OleDbCommand
        Dim cmod22 As OleDbCommand
        Dim cmodR As OleDbCommand
        Dim Rateeren As OleDbCommand
        Dim SI As OleDbDataReader
        Dim SD As OleDbCommand
        Dim DT As DateTime = DateTime.Today.Date
        ' Default payment date is the first ten characters of today's culture-formatted date text,
        ' which drops the time part for a dd/MM/yyyy pattern.
        Dim DataCorrente As String = DT.ToString.Substring(0, 10)
        Dim Rag As String
        Dim Nom As String
        Dim Indi As String
        Dim citta As String
        Dim prov As String
        Dim Stato As String
        Dim Logo As String
        Dim PIVA As String
        Dim CF As String
        Dim Regime As String
        Dim RNo As OleDb.OleDbDataAdapter
        If CheckBox4.Checked = True Then
            kk = "SI"
            ' A paid invoice takes the picker date instead, built without zero padding, so day 5
            ' of month 3 gives 5/3/ followed by the year.
            DataCorrente = (DateTimePicker2.Value.Day & "/" & DateTimePicker2.Value.Month & "/" & DateTimePicker2.Value.Year)
        End If
        Dim amm As OleDb.OleDbDataAdapter
        Dim TNU2, Rag2, Rag3 As String
        ' Every text variable starts empty, so the header update writes empty strings, not
        ' Nothing, when DatiFatture is not read.
        Rag = ""
        Rag2 = ""
        Rag3 = ""
        Nom = ""
        Indi = ""
        citta = ""
        prov = ""
        Stato = ""
        PIVA = ""
        CF = ""
        Regime = ""
        Logo = ""
        TNU2 = ""
        Dim penna As OleDb.OleDbDataReader
        Dim pennavV As OleDb.OleDbDataReader
        Dim cmodRR As OleDb.OleDbCommand
        Dim RNoC As OleDb.OleDbDataAdapter
        Dim RNoE As OleDb.OleDbDataAdapter
        Dim cancella As OleDb.OleDbDataAdapter
        Dim row As OleDb.OleDbDataAdapter
        Dim rowOp As OleDb.OleDbDataAdapter
        Dim cmo As OleDb.OleDbCommand
        Dim cmoP As OleDb.OleDbCommand
        Dim cmodOp As OleDb.OleDbCommand
        Dim cmodR1 As OleDb.OleDbCommand
        Dim cmodR2 As OleDb.OleDbCommand
        Dim cmodR3 As OleDb.OleDbCommand
        Dim read As OleDb.OleDbDataReader
        Dim reader1 As OleDb.OleDbDataReader
        Dim cmodN As OleDb.OleDbCommand
        Dim DADD, MESEC, ANNOC As Integer

        cmo = New OleDb.OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            Call objConnection.Open()
        End If
        cmo.Connection = objConnection
        With DateTime.Now.Date
            DADD = .Day
            MESEC = .Month
            ANNOC = .Year
        End With

        Dim sql As String
        ' The selected number and year must match a row with an empty Numerazione. Otherwise Read
        ' finds nothing and reader1(0) raises an error that ends in scrivierrore. A non-numeric
        ' combo text fails earlier, in CInt.
        sql = "SELECT ID FROM FattureR WHERE Numero=? AND Anno=? AND Numerazione=''"
        cmodN = New OleDb.OleDbCommand(sql, objConnection)
        cmodN.Parameters.AddWithValue("Numero", CInt(ComboBox7.Text))
        cmodN.Parameters.AddWithValue("Anno", CInt(ComboBox1.Text))
        reader1 = cmodN.ExecuteReader
        reader1.Read()
        Dim FID As Integer = reader1(0)
        reader1.Close()
        ' TextBox1 overrides the day only when filled. An empty box keeps GIORNO's previous value.
        If TextBox1.Text <> "" Then GIORNO = TextBox1.Text
        ' OleDb binds ? markers by position, not by name, so the AddWithValue calls must follow
        ' the marker order. The date parts and the ID are concatenated as integers.
        sql = "UPDATE FattureR SET Numero=?,NumeroRBis=? ,Giorno=" & GIORNO & ",Mese=" & MESER & ",Anno=" & ANNOR & ",Pagamento=?,ST=?,SIN=?,SIM=?,Pagata=?,DataPag=? WHERE ID=" & FID & ""
        cmod = New OleDb.OleDbCommand(sql, objConnection)
        cmod.Parameters.AddWithValue("Numero", CInt(ComboBox7.Text))
        cmod.Parameters.AddWithValue("NumeroRBis", TextBox24.Text)
        cmod.Parameters.AddWithValue("Pagamento", ComboBox4.Text)
        ' CDbl reads the amount boxes with the current culture, matching the comma-only input
        ' their KeyPress handlers allow. An empty box raises an error.
        cmod.Parameters.AddWithValue("ST", CDbl(TextBox15.Text))
        cmod.Parameters.AddWithValue("SIN", CDbl(TextBox16.Text))
        cmod.Parameters.AddWithValue("SIM", CDbl(TextBox17.Text))
        cmod.Parameters.AddWithValue("Pagata", kk)
        cmod.Parameters.AddWithValue("DataPag", DataCorrente)
        ' ExecuteScalar only runs the UPDATE here; no result set is used.
        RNo = cmod.ExecuteScalar
        sql = "SELECT count(*) FROM DatiFatture"
        cmodR = New OleDb.OleDbCommand(sql, objConnection)
        read = cmodR.ExecuteReader
        read.Read()
        Dim Numero1 As Object
        Numero1 = read(0)
        read.Close()
        ' The issuer block is copied only when DatiFatture has exactly one row. With zero or
        ' several rows the header is written with empty strings.
        If Numero1 = 1 Then
            sql = "SELECT * FROM DatiFatture"
            Rateeren = New OleDb.OleDbCommand(sql, objConnection)
            SI = Rateeren.ExecuteReader
            SI.Read()
            ' Columns are read by ordinal 1 to 10, skipping column 0. The same variables are
            ' reused later for the counterpart block.
            Rag3 = SI(1).ToString
            Nom = SI(2).ToString
            Indi = SI(3).ToString
            citta = SI(4).ToString
            prov = SI(5).ToString
            Stato = SI(6).ToString
            PIVA = SI(7).ToString
            CF = SI(8).ToString
            Regime = SI(9).ToString
            Logo = SI(10).ToString
            SI.Close()
        End If
        ' Header values bind by position, so Nome receives DatiFatture column 1, Via column 2 and
        ' so on, up to Logo from column 10.
        sql = "UPDATE IntestazioneFatturaR SET Nome=?,Via=?,N=?,CAP=?,Citta=?,Stato=?,Piva=?,CF=?,Reg=?,Logo=? WHERE Fattura=" & FID & ""
        SD = New OleDbCommand(sql, objConnection)
        SD.Parameters.AddWithValue("Nome", Rag3)
        SD.Parameters.AddWithValue("Via", Nom)
        SD.Parameters.AddWithValue("N", Indi)
        SD.Parameters.AddWithValue("CAP", citta)
        SD.Parameters.AddWithValue("Citta", prov)
        SD.Parameters.AddWithValue("Stato", Stato)
        SD.Parameters.AddWithValue("Piva", PIVA)
        SD.Parameters.AddWithValue("CF", CF)
        SD.Parameters.AddWithValue("Reg", Regime)
        SD.Parameters.AddWithValue("Logo", Logo)
        amm = SD.ExecuteScalar
        ' CLIENTE is indexed by ComboBox8's selected position. With no selection no supplier is
        ' found.
        sql = "SELECT count(*) FROM Fornitori WHERE ID=" & If(ComboBox8.SelectedIndex < 0, 0, CLIENTE(ComboBox8.SelectedIndex)) & ""
        cmodRR = New OleDb.OleDbCommand(sql, objConnection)
        penna = cmodRR.ExecuteReader
        penna.Read()

        ' The supplier row is used only when exactly one Fornitori row has the selected ID and
        ' CheckBox2 is ticked. Otherwise the on-screen counterpart data is saved after a warning.
        ' penna stays open until the end of the method.
        If penna(0) = 1 And CheckBox2.Checked = True Then
            sql = "SELECT * FROM Fornitori WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""
            cmodR1 = New OleDb.OleDbCommand(sql, objConnection)
            pennavV = cmodR1.ExecuteReader
            pennavV.Read()
            ' Supplier columns are taken by fixed ordinals, not in sequence. Once bound by
            ' position below, CAP receives column 10, Città column 7 and Provincia column 31.
            Rag = pennavV(1).ToString
            Rag2 = pennavV(3).ToString
            Rag3 = pennavV(2).ToString
            Nom = pennavV(8).ToString
            Indi = pennavV(9).ToString
            citta = pennavV(10).ToString
            prov = pennavV(7).ToString
            PIVA = pennavV(17).ToString
            CF = pennavV(4).ToString
            TNU2 = pennavV(31).ToString
            Stato = pennavV(11).ToString
            pennavV.Close()
            Dim Rateeren33 As Object
            Rateeren33 = ""
            ' Intestazione records the radio choice: R when RadioButton1 is checked, CN otherwise.
            If RadioButton1.Checked = True Then
                Rateeren33 = "R"
            Else
                Rateeren33 = "CN"
            End If
            sql = "UPDATE ClienteFatturaR SET RagSociale=?,Cognome=?,Nome=?,Via=?,N=?,CAP=?,Città=?,Piva=?,CF=?,Stato=?,Provincia=?,Intestazione=? WHERE Fattura=" & FID
            cmodR2 = New OleDb.OleDbCommand(sql, objConnection)
            cmodR2.Parameters.AddWithValue("RagSociale", Rag)
            cmodR2.Parameters.AddWithValue("Cognome", Rag2)
            cmodR2.Parameters.AddWithValue("Nome", Rag3)
            cmodR2.Parameters.AddWithValue("Via", Nom)
            cmodR2.Parameters.AddWithValue("N", Indi)
            cmodR2.Parameters.AddWithValue("CAP", citta)
            cmodR2.Parameters.AddWithValue("Citta", prov)
            cmodR2.Parameters.AddWithValue("Piva", PIVA)
            cmodR2.Parameters.AddWithValue("CF", CF)
            cmodR2.Parameters.AddWithValue("Stato", Stato)
            cmodR2.Parameters.AddWithValue("Provincia", TNU2)
            cmodR2.Parameters.AddWithValue("Intestazione", CStr(Rateeren33))
            RNoC = cmodR2.ExecuteScalar
        Else
            MsgBox("La fattura sarà registrata con i dati visualizzati del destinatario.", MsgBoxStyle.Exclamation)

            ' The counterpart fields come straight from the form's text boxes, bound in the same
            ' order as in the supplier branch.
            Rag = TextBox20.Text
            Rag2 = TextBox19.Text
            Rag3 = TextBox21.Text
            Nom = TextBox4.Text
            Indi = TextBox5.Text
            citta = TextBox7.Text
            prov = TextBox3.Text
            PIVA = TextBox8.Text
            CF = TextBox9.Text
            TNU2 = TextBox22.Text
            Stato = TextBox18.Text
            Dim Rateeren33 As Object
            Rateeren33 = ""
            If RadioButton1.Checked = True Then
                Rateeren33 = "R"
            Else
                Rateeren33 = "CN"
            End If
            sql = "UPDATE ClienteFatturaR SET RagSociale=?,Cognome=?,Nome=?,Via=?,N=?,CAP=?,Città=?,Piva=?,CF=?,Stato=?,Provincia=?,Intestazione=? WHERE Fattura=" & FID
            cmodR3 = New OleDb.OleDbCommand(sql, objConnection)
            cmodR3.Parameters.AddWithValue("RagSociale", Rag)
            cmodR3.Parameters.AddWithValue("Cognome", Rag2)
            cmodR3.Parameters.AddWithValue("Nome", Rag3)
            cmodR3.Parameters.AddWithValue("Via", Nom)
            cmodR3.Parameters.AddWithValue("N", Indi)
            cmodR3.Parameters.AddWithValue("CAP", citta)
            cmodR3.Parameters.AddWithValue("Citta", prov)
            cmodR3.Parameters.AddWithValue("Piva", PIVA)
            cmodR3.Parameters.AddWithValue("CF", CF)
            cmodR3.Parameters.AddWithValue("Stato", Stato)
            cmodR3.Parameters.AddWithValue("Provincia", TNU2)
            cmodR3.Parameters.AddWithValue("Intestazione", CStr(Rateeren33))
            RNoE = cmodR3.ExecuteScalar
        End If

        ' Line items are replaced, not merged: every existing row for this invoice is deleted
        ' before the grid is written back.
        sql = "DELETE FROM ContenutoFatturaR WHERE Fattura=" & FID & ""
        cmod22 = New OleDb.OleDbCommand(sql, objConnection)
        cancella = cmod22.ExecuteScalar
        Dim PrezzoLordoTotale As Double
        Dim cmodIns As OleDb.OleDbCommand
        Dim insR As OleDb.OleDbDataAdapter
        ' Each grid row becomes one ContenutoFatturaR row. Cells map out of order; for example,
        ' Descrizione takes cell 3, CODICE cell 2 and PrezzoUni cell 4.
        For intRowCount As Integer = 0 To DataGridView1.RowCount - 1
            Dim prezzovvv As String
            Dim IDinserito, aliquotaIVA, SCO, BE, EG, FG, CODE, PG As String
            CODE = DataGridView1.Rows(intRowCount).Cells(3).Value
            FG = DataGridView1.Rows(intRowCount).Cells(0).Value
            EG = DataGridView1.Rows(intRowCount).Cells(1).Value
            prezzovvv = DataGridView1.Rows(intRowCount).Cells(2).Value
            IDinserito = DataGridView1.Rows(intRowCount).Cells(4).Value
            PG = DataGridView1.Rows(intRowCount).Cells(9).Value
            aliquotaIVA = DataGridView1.Rows(intRowCount).Cells(6).Value
            SCO = DataGridView1.Rows(intRowCount).Cells(7).Value
            BE = DataGridView1.Rows(intRowCount).Cells(2).Value
            ' The rate is stored as a fraction. A cell 6 value of 22 becomes 0.22, then is written
            ' as text in the current culture, for example 0,22 under an Italian culture.
            PrezzoLordoTotale = DataGridView1.Rows(intRowCount).Cells(6).Value / 100
            sql = "INSERT INTO ContenutoFatturaR (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & FID & ",?,?,?,?,?,?,?,?)"
            cmodIns = New OleDb.OleDbCommand(sql, objConnection)
            cmodIns.Parameters.AddWithValue("Descrizione", CODE)
            cmodIns.Parameters.AddWithValue("Un", FG)
            ' If(x, "") turns an empty cell's Nothing into an empty string, so every parameter has
            ' a value.
            cmodIns.Parameters.AddWithValue("Quantita", If(EG, ""))
            cmodIns.Parameters.AddWithValue("PrezzoUni", If(IDinserito, ""))
            cmodIns.Parameters.AddWithValue("AliquotaIVA", CStr(PrezzoLordoTotale))
            cmodIns.Parameters.AddWithValue("Sconto", If(SCO, ""))
            cmodIns.Parameters.AddWithValue("CODICE", If(BE, ""))
            cmodIns.Parameters.AddWithValue("Prez3", If(PG, ""))

            insR = cmodIns.ExecuteScalar
        Next intRowCount
        If objConnection.State = ConnectionState.Closed Then

            Call objConnection.Open()

        End If

        ' Keeps the protocol description in step with the new number and date, using the same day,
        ' month and year written to FattureR.
        sql = "UPDATE Protocollo SET Descrizione=? WHERE Provenienza='FattureRicevute' AND IDProvenienza=" & FID
        cmoP = New OleDb.OleDbCommand(sql, objConnection)
        cmoP.Parameters.AddWithValue("Descrizione", "Fattura Ricevuta N" & TextBox24.Text & " " & GIORNO & "/" & MESER & "/" & ANNOR)
        row = cmoP.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' The audit record is written after the connection is closed and reopened.
        If objConnection.State = ConnectionState.Closed Then
            Call objConnection.Open()
        End If
        Dim STRING1 As String
        STRING1 = Principale.TextBox6.Text
        sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) " _
                    + "VALUES (?,?,?,?);"
        cmodOp = New OleDb.OleDbCommand(sql, objConnection)
        cmodOp.Parameters.AddWithValue("Data", CStr(Now.Date))
        ' Time is stored as hour:minute without padding, so five past nine is stored as 9:5.
        cmodOp.Parameters.AddWithValue("Ora", Now.Hour & ":" & Now.Minute)
        cmodOp.Parameters.AddWithValue("Testo", "Modificata la Fattura (R) N°" & ComboBox7.Text & " del " & ComboBox1.Text)
        ' The user name comes from TextBox6 on the Principale form.
        cmodOp.Parameters.AddWithValue("Utente", STRING1)

        rowOp = cmodOp.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        penna.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub

scrivierrore:
        ' The handler closes the connection, shows the error number and form name, then appends
        ' one line with date, time, number, line and description to Error.log in the application
        ' folder.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString() & " in Form " & Me.Name.ToString() _
                & vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim filepath As String = Application.StartupPath & "\Error.log"
            ' Write error to log file.
            File.AppendAllText(filepath, DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

        Exit Sub
    End Sub


    Private Sub TextBox15_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        ' Only digits, backspace (8) and comma (44) reach the box. Any other key is marked handled
        ' and dropped.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox15_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        ' Clicking clears the 0,00 placeholder so an amount can be typed directly.
        If TextBox15.Text = "0,00" Then TextBox15.Text = ""
    End Sub

    Private Sub TextBox16_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox16_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        If TextBox16.Text = "0,00" Then TextBox16.Text = ""
    End Sub

    Private Sub TextBox17_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox17_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        If TextBox17.Text = "0,00" Then TextBox17.Text = ""
    End Sub

    Private Sub ComboBox1_KeyPress1(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        ' Typing is blocked, so the year can only come from the list items.
        e.Handled = True
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Selezionare is the prompt text. Choosing a real year refills the months, then disables
        ' and clears the invoice number combo before cancellafattura runs.
        If ComboBox1.Text <> "Selezionare" Then
            ComboBox9.Enabled = True
            riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            Call cancellafattura()
        End If
    End Sub
    ''' <summary>
    ''' Fills ComboBox9 with the distinct months that have invoices with an empty Numerazione in the
    ''' year shown in ComboBox1.
    ''' </summary>
    Private Sub riempimesi()
        On Error GoTo scrivierrore
        Dim slq As String
        Dim reader1 As OleDb.OleDbDataReader
        Dim cmodr As OleDb.OleDbCommand

        Dim Numero As Integer
        Dim cmodnum As New OleDb.OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        cmodnum.Connection = objConnection
        ' Distinct months are counted first so the read loop below knows how many rows to take.
        slq = "SELECT count(*) FROM (SELECT DISTINCT Mese FROM FattureR WHERE Anno=? AND Numerazione='')"
        cmodr = New OleDb.OleDbCommand(slq, objConnection)
        cmodr.Parameters.AddWithValue("Anno", CInt(ComboBox1.Text))
        reader1 = cmodr.ExecuteReader
        reader1.Read()
        Numero = reader1(0)
        reader1.Close()
        ' The list is cleared before either branch, so a year with no invoices leaves it empty and
        ' disabled.
        ComboBox9.Items.Clear()
        If Numero <> 0 Then
            Dim stri As String
            ' The query has no ORDER BY, so the months appear in whatever order the provider
            ' returns.
            stri = "SELECT Mese FROM (SELECT DISTINCT Mese FROM FattureR WHERE Anno=? AND Numerazione='')"
            Dim r As OleDb.OleDbCommand
            Dim rs As OleDb.OleDbDataReader
            r = New OleDb.OleDbCommand(stri, objConnection)
            r.Parameters.AddWithValue("Anno", CInt(ComboBox1.Text))
            rs = r.ExecuteReader
            Dim intcounter As Integer
            ' Reads exactly Numero rows, matching the count taken above with the same filter.
            For intcounter = 0 To Numero - 1
                rs.Read()
                ComboBox9.Items.Add(rs(0))
            Next
            rs.Close()
            ComboBox9.Text = "Selezionare"
            ComboBox9.Enabled = True
        Else
            ComboBox9.Text = "Nessuna fattura"
            ComboBox9.Enabled = False
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Exit Sub

scrivierrore:
        ' Logs the error number, line and description to Error.log in the same format as
        ' emettifattura's handler.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString() & " in Form " & Me.Name.ToString() _
                & vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim filepath As String = Application.StartupPath & "\Error.log"
            ' Write error to log file.
            File.AppendAllText(filepath, DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub


End Class
