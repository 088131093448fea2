' Loads a saved order into the form through chained selections. The year in ComboBox1 fills the
' month list in ComboBox9, and a chosen month fills the order-number list in ComboBox7. A chosen
' number loads that order's header fields, VAT rates, customer data and rows. riempimesi,
' riempinumeri and riempifattura share a tail reached through On Error GoTo: it shows a message
' and appends a dated line to Error.log in the startup folder. RiempicomboIVA catches its own
' failures and falls back to the FIVA fields instead.
Imports System.Data.OleDb

Partial Public Class VisualOrdinazione
    Inherits System.Windows.Forms.Form

    'dichiarazioni variabili

    Private FIVA1 As Integer
    Private FIVA2 As Integer
    Private FIVA3 As Integer
    Private FIVA4 As Integer

    ''' <summary>
    ''' Fills ComboBox9 with the distinct months that have orders in the year in ComboBox1. It
    ''' counts first and then reads exactly that many rows. Example: orders in months 3 and 7 give a
    ''' count of 2, so the loop reads two rows and adds 3 and 7.
    ''' </summary>
    Private Sub riempimesi()
        On Error GoTo err_Form
        Dim sqlCRI10 As String
        Dim cmdCRI10 As OleDb.OleDbCommand
        Dim dataRCRI10 As OleDb.OleDbDataReader
        Dim NumOccorrenze As Integer

        Dim cmdS As New OleDbCommand
        ' Opened only when closed; the close at the end likewise runs only when the connection is
        ' open.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmdS.Connection = objConnection

        sqlCRI10 = "SELECT count(*) FROM (SELECT DISTINCT Mese FROM Ordinazioni WHERE Anno=?)"

        cmdCRI10 = New OleDbCommand(sqlCRI10, objConnection)
        ' OleDb parameters are positional, so the "?" name is ignored and the order of
        ' AddWithValue calls must match the placeholders. CInt fails on non-numeric text and jumps
        ' to err_Form.
        cmdCRI10.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        dataRCRI10 = cmdCRI10.ExecuteReader
        dataRCRI10.Read()
        ' count(*) returns one row even when no month matches, so Read always has a value here.
        NumOccorrenze = dataRCRI10(0)
        dataRCRI10.Close()

        ' Cleared before refilling so changing the year does not pile up months from earlier
        ' years.
        ComboBox9.Items.Clear()

        If Not NumOccorrenze = 0 Then

            sqlCRI10 = "SELECT Mese FROM (SELECT DISTINCT Mese FROM Ordinazioni WHERE Anno=?)"

            Dim cmd As OleDbCommand = New OleDbCommand(sqlCRI10, objConnection)
            cmd.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
            Dim dataR As OleDbDataReader = cmd.ExecuteReader
            Dim ir As Integer

            ' The loop bound comes from the separate count query, not from Read returning False.
            For ir = 0 To NumOccorrenze - 1
                dataR.Read()
                ComboBox9.Items.Add(dataR(0))

            Next
            dataR.Close()
            ' The ComboBox9 handler ignores this placeholder text, so showing it does not trigger
            ' a number lookup.
            ComboBox9.Text = "Selezionare"
            ComboBox9.Enabled = True

        Else
            ComboBox9.Text = "Nessuna ordinazione"
            ComboBox9.Enabled = False

        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' Reached both after normal completion and on error; on the normal path Err.Number is zero, so
' nothing is reported.
err_Form:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" _
            & Err.Number.ToString() & " in Form " & Me.Name.ToString() & Chr(13) & Chr(10) & "Contattare il Fornitore del Software per segnalare l'errore." _
            )

            Dim sFile As String = Application.StartupPath & "\Error.log"
            ' The log line holds day/month/year, hour:minute, error number, Erl and the
            ' description, ending with CR LF.
            Dim sErr As String = System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute _
& " - Error Number: " & Err.Number.ToString & " Line:" & Err.Erl.ToString & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description + Chr(13) & Chr(10)
            System.IO.File.AppendAllText(sFile, sErr)
        End If
    End Sub
    ''' <summary>
    ''' Fills ComboBox7 with the order numbers for the year in ComboBox1 and the month in ComboBox9,
    ''' using the same count-then-read pattern as riempimesi.
    ''' </summary>
    Private Sub riempinumeri()
        On Error GoTo err_Form
        Dim sqlCRI10 As String
        Dim cmdCRI10 As OleDb.OleDbCommand
        Dim dataRCRI10 As OleDb.OleDbDataReader
        Dim NumOccorrenze As Integer

        Dim cmdS As New OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmdS.Connection = objConnection


        sqlCRI10 = "SELECT count(*) FROM Ordinazioni WHERE Anno=? AND Mese=?"

        cmdCRI10 = New OleDbCommand(sqlCRI10, objConnection)
        cmdCRI10.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        ' Second placeholder is Mese, so the year must be added first.
        cmdCRI10.Parameters.AddWithValue("?", CInt(ComboBox9.Text))
        dataRCRI10 = cmdCRI10.ExecuteReader
        dataRCRI10.Read()
        NumOccorrenze = dataRCRI10(0)
        dataRCRI10.Close()

        ComboBox7.Items.Clear()

        ' With no orders the list is disabled and shows a message instead of the placeholder.
        If Not NumOccorrenze = 0 Then

            sqlCRI10 = "SELECT Numero FROM Ordinazioni WHERE Anno=? AND Mese=?"

            Dim cmd2 As OleDbCommand = New OleDbCommand(sqlCRI10, objConnection)
            cmd2.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
            cmd2.Parameters.AddWithValue("?", CInt(ComboBox9.Text))
            Dim dataR2 As OleDbDataReader = cmd2.ExecuteReader
            Dim ir As Integer

            For ir = 0 To NumOccorrenze - 1
                dataR2.Read()
                ComboBox7.Items.Add(dataR2(0))

            Next
            dataR2.Close()
            ComboBox7.Text = "Selezionare"
            ComboBox7.Enabled = True

        Else
            ComboBox7.Text = "Nessuna ordinazione"
            ComboBox7.Enabled = False

        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

err_Form:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" _
            & Err.Number.ToString() & " in Form " & Me.Name.ToString() & Chr(13) & Chr(10) & "Contattare il Fornitore del Software per segnalare l'errore." _
            )

            Dim sFile As String = Application.StartupPath & "\Error.log"
            Dim sErr As String = System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute _
& " - Error Number: " & Err.Number.ToString & " Line:" & Err.Erl.ToString & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description + Chr(13) & Chr(10)
            System.IO.File.AppendAllText(sFile, sErr)
        End If
    End Sub
    ''' <summary>
    ''' A real month refreshes the number list and calls cancellafattura, so a previously loaded
    ''' order is not left on screen under a new month.
    ''' </summary>
    Private Sub ComboBox9_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged
        If Not ComboBox9.Text = "Selezionare" Then
            ComboBox7.Enabled = True
            riempinumeri()
            cancellafattura()
        End If
    End Sub
    ''' <summary>
    ''' Loads the order as soon as a number is chosen; empty text is skipped.
    ''' </summary>
    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        If Not ComboBox7.Text = "" Then

            caricadatifattura()
        End If
    End Sub
    ''' <summary>
    ''' Page count assumes 20 rows per page. The 0.01 keeps exact multiples from adding a page: 40
    ''' rows gives Int(1 + 1.99) = 2, 41 rows gives Int(1 + 2.04) = 3, and 0 rows gives Int(0.99) =
    ''' 0.
    ''' </summary>
    Private Sub caricadatifattura()
        riempifattura()
        NumeroRighe = DataGridView1.RowCount
        NumPagine = Int(1 + (DataGridView1.RowCount / 20 - 0.01))
        Button6.Enabled = True
    End Sub



    ''' <summary>
    ''' Writes the order's four VAT rates into column 1 of DataGridView2 rows 0 to 3 with a percent
    ''' sign, then passes the same values to riempiiva. The grid must already have at least four
    ''' rows.
    ''' </summary>
    Private Sub RiempicomboIVA(ByVal IDF As Integer)
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim dataRB As OleDb.OleDbDataReader = Nothing
        Try
            Dim sqlB
            Dim cmdB As OleDb.OleDbCommand
            sqlB = "SELECT iva1,iva2,iva3,iva4 FROM IvaOrdinazioni WHERE IDfattura=" & IDF & ""
            cmdB = New OleDbCommand(sqlB, objConnection)
            dataRB = cmdB.ExecuteReader
            ' With no matching row Read returns False and the indexing below throws, which sends
            ' control to the fallback branch.
            dataRB.Read()
            DataGridView2.Rows(0).Cells(1).Value = dataRB(0) & "%"
            DataGridView2.Rows(1).Cells(1).Value = dataRB(1) & "%"
            DataGridView2.Rows(2).Cells(1).Value = dataRB(2) & "%"
            DataGridView2.Rows(3).Cells(1).Value = dataRB(3) & "%"

            riempiiva(dataRB(0), dataRB(1), dataRB(2), dataRB(3))
            dataRB.Close()
        Catch ex As Exception
            ' Closes the reader before the fallback so it does not stay open on the shared
            ' connection.
            If Not dataRB Is Nothing AndAlso Not dataRB.IsClosed Then dataRB.Close()
            DataGridView2.Rows(0).Cells(1).Value = FIVA1 & "%"
            DataGridView2.Rows(1).Cells(1).Value = FIVA2 & "%"
            DataGridView2.Rows(2).Cells(1).Value = FIVA3 & "%"
            DataGridView2.Rows(3).Cells(1).Value = FIVA4 & "%"

            riempiiva(FIVA1, FIVA2, FIVA3, FIVA4)
        End Try

    End Sub

    ''' <summary>
    ''' Loads the order chosen by number (ComboBox7) and year (ComboBox1) into the form. The month
    ''' is not part of these lookups, so Numero plus Anno is expected to find one order.
    ''' </summary>
    Private Sub riempifattura()

        On Error GoTo err_Form
        ' Clears the displayed order first so fields from a previous order do not remain when this
        ' one has no value for them.
        cancellafattura()
        Dim cmdS As New OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmdS.Connection = objConnection

        '*********************inizio parte comune*******************
        Dim sqlA As String
        Dim cmdA As OleDb.OleDbCommand
        Dim dataRA As OleDb.OleDbDataReader
        Dim sqlA2 As String
        Dim cmdA2 As OleDb.OleDbCommand
        Dim dataRA2 As OleDb.OleDbDataReader
        Dim sqlA3 As String
        Dim cmdA3 As OleDb.OleDbCommand
        Dim dataRA3 As OleDb.OleDbDataReader

        Dim IDF As Integer

        '$$$$$$$$$$$$$$$ RIEMPIMENTO DELLA PARTE SOPRA FATTURA $$$$$$$$$$$$$$$$$$$$$$


        Dim sqlCRI10 As String
        Dim cmdCRI10 As OleDb.OleDbCommand
        Dim pagamento As OleDb.OleDbDataReader
        Dim FOCI
        Dim SOC As Integer


        ' The reads below depend on column positions: 0 Pagamento, 1–3 ST/SIN/SIM, 4 ARTIVA, 5
        ' Validita, 6 Confermato, 7 Consegnata.
        sqlCRI10 = "SELECT Pagamento,ST,SIN,SIM,ARTIVA,Validita,Confermato,Consegnata FROM Ordinazioni WHERE (Numero=? AND Anno=?)"
        cmdCRI10 = New OleDbCommand(sqlCRI10, objConnection)
        cmdCRI10.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
        cmdCRI10.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        pagamento = cmdCRI10.ExecuteReader
        pagamento.Read()
        ComboBox4.Text = pagamento(0).ToString
        TextBox15.Text = pagamento(1).ToString
        TextBox16.Text = pagamento(2).ToString
        TextBox17.Text = pagamento(3).ToString
        TextBox23.Text = pagamento(5).ToString

        ' Confermato is stored as the text "SI", while Consegnata below is compared with the
        ' number 1.
        If pagamento(6).ToString = "SI" Then
            CheckBox5.Checked = True
        Else
            CheckBox5.Checked = False
        End If
        If pagamento(7) = 1 Then
            CheckBox6.Checked = True
        Else
            CheckBox6.Checked = False
        End If

        ' ARTIVA is kept in FOCI before the reader closes; it decides below whether the extra
        ' Table03 fields are shown.
        FOCI = pagamento(4).ToString
        pagamento.Close()


        ' The ID is fetched with the same Numero/Anno keys. Its queries are built by
        ' concatenation, and Table01/Table03 match it as quoted text.
        sqlCRI10 = "SELECT ID FROM Ordinazioni WHERE (Numero=? AND Anno=?)"
        Dim cmd2 As OleDbCommand = New OleDbCommand(sqlCRI10, objConnection)
        cmd2.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
        cmd2.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        Dim dataR2 As OleDbDataReader = cmd2.ExecuteReader
        dataR2.Read()
        IDF = dataR2(0)
        dataR2.Close()
        ' RiempicomboIVA handles its own errors, so a missing VAT row does not abort the rest of
        ' this load.
        RiempicomboIVA(IDF)

        ' Only orders with a non-empty ARTIVA show ComboBox6 and TextBox13, filled from the
        ' Table03 row keyed by the order ID.
        If FOCI <> "" Then

            sqlA2 = "SELECT CampoA1,Note1 FROM Table03 WHERE Codice=" & "'" & IDF & "'"
            cmdA2 = New OleDbCommand(sqlA2, objConnection)
            dataRA2 = cmdA2.ExecuteReader
            dataRA2.Read()

            ComboBox6.Visible = True
            TextBox13.Visible = True
            TextBox13.Text = dataRA2(1).ToString
            ComboBox6.Text = dataRA2(0).ToString
            dataRA2.Close()



        End If


        ' Reopens the connection if anything before this point left it closed.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        sqlCRI10 = "SELECT Giorno FROM Ordinazioni WHERE (Numero=? AND Anno=?)"
        Dim cmdC As OleDbCommand = New OleDbCommand(sqlCRI10, objConnection)
        cmdC.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
        cmdC.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        Dim dataRC As OleDbDataReader = cmdC.ExecuteReader
        dataRC.Read()
        GIORNO = dataRC(0)
        dataRC.Close()

        'questa parte serve a riempire titolo, cognome e nome della persona che ci avrà lasciato l'ordinazione
        SOC = 0
        sqlA = "SELECT RagSociale,Cognome,Nome FROM ClienteOrdinazione WHERE Fattura=" & IDF & ""
        cmdA = New OleDbCommand(sqlA, objConnection)
        dataRA = cmdA.ExecuteReader
        dataRA.Read()
        ' Builds the ComboBox8 text from company C, surname S and given name N. Both C and S give
        ' "C (S N)", only S gives "S N", and otherwise just C. SelectedItem changes only if an
        ' equal string is already in the list.
        If Not dataRA(0).ToString = "" And Not dataRA(1).ToString = "" Then
            ComboBox8.SelectedItem = dataRA(0).ToString() & " (" & dataRA(1).ToString & " " & dataRA(2).ToString & ")"
        Else
            If dataRA(0).ToString = "" And Not dataRA(1).ToString = "" Then
                ComboBox8.SelectedItem = dataRA(1).ToString() & " " & dataRA(2).ToString
            Else
                ComboBox8.SelectedItem = dataRA(0).ToString()
            End If
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' Second reader on the same customer row while dataRA is still open. Fields are mapped by
        ' index: 5 CAP goes to TextBox3, 4 N to TextBox4, and 3 Via to TextBox5. Intestazione is
        ' selected but never read.
        sqlA3 = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteOrdinazione WHERE Fattura=" & IDF & ""
        cmdA3 = New OleDbCommand(sqlA3, objConnection)
        dataRA3 = cmdA3.ExecuteReader
        dataRA3.Read()
        TextBox20.Text = dataRA3(0).ToString()
        TextBox19.Text = dataRA3(1).ToString()
        TextBox21.Text = dataRA3(2).ToString()
        TextBox3.Text = dataRA3(5).ToString()
        TextBox4.Text = dataRA3(4).ToString()
        TextBox5.Text = dataRA3(3).ToString()
        TextBox7.Text = dataRA3(6).ToString()
        TextBox18.Text = dataRA3(7).ToString()
        TextBox8.Text = dataRA3(8).ToString()
        TextBox9.Text = dataRA3(9).ToString()
        TextBox22.Text = dataRA3(10).ToString()
        dataRA3.Close()
        ' SOC becomes 1 only after both customer reads finish, because any earlier failure jumps
        ' straight to err_Form.
        SOC = 1
        dataRA.Close()

        If SOC = 1 Then

            Call riempicampicliente()

        End If

        ' Order rows are loaded after the customer fields.
        riempirighefattura()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim NumOccorrenze2 As Integer

        ' If Table01 has a row for this order ID, its CampoA4 replaces the Validita value shown in
        ' TextBox23.
        sqlCRI10 = "SELECT count(CampoA4) FROM Table01 WHERE CampoA3=" & "'" & IDF & "'"
        Dim cmdCRI15 = New OleDbCommand(sqlCRI10, objConnection)
        Dim dataRCRI15 = cmdCRI15.ExecuteReader
        dataRCRI15.Read()
        NumOccorrenze2 = dataRCRI15(0)
        dataRCRI15.Close()

        If NumOccorrenze2 > 0 Then


            sqlCRI10 = "SELECT CampoA4 FROM Table01 WHERE CampoA3=" & "'" & IDF & "'"
            Dim cmdCRI3 = New OleDbCommand(sqlCRI10, objConnection)
            Dim dataRCRI3 = cmdCRI3.ExecuteReader
            dataRCRI3.Read()
            TextBox23.Text = dataRCRI3(0).ToString
            dataRCRI3.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' On error, any readers still open and the connection are closed before the message and log entry.
err_Form:
        If Err.Number <> 0 Then
            If Not dataRA2 Is Nothing AndAlso Not dataRA2.IsClosed Then dataRA2.Close()
            If Not dataRA3 Is Nothing AndAlso Not dataRA3.IsClosed Then dataRA3.Close()
            If Not dataRA Is Nothing AndAlso Not dataRA.IsClosed Then dataRA.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" _
            & Err.Number.ToString() & " in Form " & Me.Name.ToString() & Chr(13) & Chr(10) & "Contattare il Fornitore del Software per segnalare l'errore." _
            )

            Dim sFile As String = Application.StartupPath & "\Error.log"
            Dim sErr As String = System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute _
& " - Error Number: " & Err.Number.ToString & " Line:" & Err.Erl.ToString & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description + Chr(13) & Chr(10)
            System.IO.File.AppendAllText(sFile, sErr)
        End If
    End Sub


End Class
