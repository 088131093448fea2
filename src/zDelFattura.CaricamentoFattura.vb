' Loads a saved invoice from MySQL into the form through cascading combo boxes. The year
' (ComboBox1) and numbering series (ComboBox10) fill the month list, a month fills the number
' list, and choosing a number loads the header, VAT rates, customer, invoice lines and order
' reference. Every query runs on the shared form-level objConnection, which each routine opens
' when it finds it closed and closes when it finishes. In the On Error routines any failure jumps
' to Avviso_Errori, which shows a message box and appends a timestamped entry to Error.log in the
' startup folder.
Imports MySql.Data.MySqlClient
Partial Public Class zDelFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' CheckBox4 and CheckBox5 are set by riempifattura from the IPC and MarchioCE columns.
    ''' TextBox15 to TextBox17 receive the ST, SIN and SIM columns of the same invoice.
    ''' </summary>
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Set by riempifattura from the Giorno column of the invoice that was loaded last.
    ''' </summary>
    Dim GIORNO As Integer

#Region " Riempimento combobox "
    ''' <summary>
    ''' Counts the distinct months first, then reads exactly that many rows to fill ComboBox9. The
    ''' count also decides whether the combo is enabled. For example, invoices stored in months 3, 3
    ''' and 5 give a count of 2, so the items are 3 and 5.
    ''' </summary>
    Private Sub riempimesi()
        ' On success, execution also falls through to Avviso_Errori. There Err.Number is 0, so
        ' nothing is shown or logged.
        On Error GoTo Avviso_Errori

        Dim cmd As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmd.Connection = objConnection
        Dim stSQL As String
        ' MySQL requires an alias on a derived table, hence "as T1".
        stSQL = "SELECT count(*) FROM (SELECT DISTINCT Mese FROM Fatture WHERE Anno=@Anno AND Numerazione=@Numerazione) as T1"
        Dim cmdA As New MySqlCommand(stSQL, objConnection)
        cmdA.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        cmdA.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        Dim dbReaderA As MySqlDataReader
        dbReaderA = cmdA.ExecuteReader
        dbReaderA.Read()
        Dim NumMesiMax As Integer = dbReaderA(0) 'Mesi
        dbReaderA.Close()


        ' Cleared before refilling so a change of year or series does not append to the old list.
        ComboBox9.Items.Clear()
        If NumMesiMax <> 0 Then
            stSQL = "SELECT Mese FROM (SELECT DISTINCT Mese FROM Fatture WHERE Anno=@Anno AND Numerazione=@Numerazione) as T1"


            Dim cmdM As New MySqlCommand(stSQL, objConnection)
            cmdM.Parameters.AddWithValue("@Anno", ComboBox1.Text)
            cmdM.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
            Dim dbReaderM As MySqlDataReader
            dbReaderM = cmdM.ExecuteReader

            ' The loop trusts that the count and the second query return the same number of rows.
            For M As Integer = 0 To NumMesiMax - 1
                dbReaderM.Read()
                ComboBox9.Items.Add(dbReaderM(0)) 'Mesi
            Next
            dbReaderM.Close()
            ' "Selezionare" is the placeholder text that ComboBox9_SelectedIndexChanged checks
            ' before loading numbers.
            ComboBox9.Text = "Selezionare"
            ComboBox9.Enabled = True
        Else
            ComboBox9.Text = "Nessuna fattura"
            ComboBox9.Enabled = False
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

Avviso_Errori:
        If Err.Number <> 0 Then

            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine _
 & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim file As String = Application.StartupPath & "\Error.log"


            ' Each log entry holds day/month/year, hour:minute, error number, form name and
            ' description on a single line.
            System.IO.File.AppendAllText(file, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & CStr(Err.Number) & " Line:" & CStr(Err.Erl) & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

            Exit Sub

        End If

    End Sub
    ''' <summary>
    ''' Fills ComboBox7 with the invoice numbers for the selected year, month and series. It uses
    ''' the same count-then-read pattern as riempimesi.
    ''' </summary>
    Private Sub riempinumeri()
        On Error GoTo Avviso_Errori

        Dim cmd As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmd.Connection = objConnection
        Dim stSQL As String
        stSQL = "SELECT count(*) FROM Fatture WHERE Anno=@Anno AND Mese=@Mese AND Numerazione=@Numerazione"
        Dim cmdA As New MySqlCommand(stSQL, objConnection)
        cmdA.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        cmdA.Parameters.AddWithValue("@Mese", ComboBox9.Text)
        cmdA.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        Dim dbReaderA As MySqlDataReader
        dbReaderA = cmdA.ExecuteReader
        dbReaderA.Read()
        Dim NumNumMax As Integer = dbReaderA(0) 'NUMERI
        dbReaderA.Close()

        ComboBox7.Items.Clear()
        If NumNumMax <> 0 Then
            stSQL = "SELECT Numero FROM Fatture WHERE Anno=@Anno AND Mese=@Mese AND Numerazione=@Numerazione"
            Dim cmdM As New MySqlCommand(stSQL, objConnection)
            cmdM.Parameters.AddWithValue("@Anno", ComboBox1.Text)
            cmdM.Parameters.AddWithValue("@Mese", ComboBox9.Text)
            cmdM.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
            Dim dbReaderM As MySqlDataReader
            dbReaderM = cmdM.ExecuteReader

            For M As Integer = 0 To NumNumMax - 1
                dbReaderM.Read()
                ComboBox7.Items.Add(dbReaderM(0)) 'Numeri
            Next
            dbReaderM.Close()
            ' The list was just cleared, so setting index 0 raises ComboBox7_SelectedIndexChanged
            ' and immediately loads the first invoice. When the month combo is disabled, only the
            ' placeholder text is shown.
            If ComboBox9.Enabled = True Then
                ComboBox7.SelectedIndex = 0
            Else
                ComboBox7.Text = "Selezionare"
            End If
            ComboBox7.Enabled = True
        Else
            ComboBox7.Text = "Nessuna fattura"
            ComboBox7.Enabled = False
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

Avviso_Errori:
        If Err.Number <> 0 Then

            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine _
 & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim file As String = Application.StartupPath & "\Error.log"


            System.IO.File.AppendAllText(file, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & CStr(Err.Number) & " Line:" & CStr(Err.Erl) & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

            Exit Sub

        End If

    End Sub
#End Region

#Region " Combobox Mesi Numeri "
    ''' <summary>
    ''' Swallows every keystroke, so the value can change only by picking from the list.
    ''' </summary>
    Private Sub ComboBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox9.KeyPress
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Clears any invoice already shown, then reloads the numbers, but only for a real month rather
    ''' than the placeholder. When both conditions hold, cancellafattura runs twice.
    ''' </summary>
    Private Sub ComboBox9_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged
        If ComboBox7.Enabled = True Then
            cancellafattura()
        End If
        If ComboBox9.Text <> "Selezionare" Then
            ComboBox7.Enabled = True
            cancellafattura()
            riempinumeri()
        End If
    End Sub

    Private Sub ComboBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox7.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Loads the chosen invoice, then enables ComboBox8, whose selection riempifattura has just set
    ''' to the invoice's customer, before calling controlloradiobutton.
    ''' </summary>
    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged

        caricadatifattura()

        ComboBox8.Enabled = True
        controlloradiobutton()

    End Sub
#End Region

#Region " Riempimento Datagrid "
    Private Sub caricadatifattura()
        riempifattura()
        NumeroRighe = DataGridView1.RowCount
        ' Pages of 20 rows; subtracting 0.01 keeps exact multiples from adding a page. 20 rows
        ' gives Int(1.99) = 1, 21 rows gives Int(2.04) = 2, and 0 rows gives Int(0.99) = 0.
        NumPagine = Int(1 + (DataGridView1.RowCount / 20 - 0.01))
        Button6.Enabled = True
    End Sub
#End Region

#Region " Carica dati IVA dell'articolo "
    ''' <summary>
    ''' Reads the four VAT rates stored for invoice IDF and writes them with a "%" suffix into
    ''' column 1 of the first four rows of DataGridView2, then passes them to riempiiva. If the
    ''' query fails or no row exists, reading a field throws and the Catch uses FIVA1 to FIVA4
    ''' instead. The grid must already hold at least four rows.
    ''' </summary>
    Private Sub RiempicomboIVA(ByVal IDF As Integer)

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim dbReader As MySqlDataReader = Nothing
        Try
            ' IDF is an Integer, so concatenating it into the SQL yields only digits.
            Dim stSQL = "SELECT iva1,iva2,iva3,iva4 FROM IvaFatture WHERE IDfattura=" & IDF & ""
            Dim cmd As New MySqlCommand(stSQL, objConnection)
            dbReader = cmd.ExecuteReader

            dbReader.Read()

            DataGridView2.Rows(0).Cells(1).Value = dbReader(0) & "%"
            DataGridView2.Rows(1).Cells(1).Value = dbReader(1) & "%"
            DataGridView2.Rows(2).Cells(1).Value = dbReader(2) & "%"
            DataGridView2.Rows(3).Cells(1).Value = dbReader(3) & "%"
            riempiiva(dbReader(0), dbReader(1), dbReader(2), dbReader(3))
            dbReader.Close()
        Catch ex As Exception
            ' The reader is closed before the fallback because a MySqlConnection allows only one
            ' open reader at a time.
            If dbReader IsNot Nothing AndAlso Not dbReader.IsClosed Then dbReader.Close()

            DataGridView2.Rows(0).Cells(1).Value = FIVA1 & "%"
            DataGridView2.Rows(1).Cells(1).Value = FIVA2 & "%"
            DataGridView2.Rows(2).Cells(1).Value = FIVA3 & "%"
            DataGridView2.Rows(3).Cells(1).Value = FIVA4 & "%"
            riempiiva(FIVA1, FIVA2, FIVA3, FIVA4)
        End Try
    End Sub
#End Region

#Region " Ricerca dati in Database e carica passaggio variabili "
    ''' <summary>
    ''' Clears the form, then loads the invoice identified by Numero, Anno and Numerazione in this
    ''' order: header fields, ID, VAT rates, optional article, day, customer (creating a placeholder
    ''' if none exists), invoice lines and order reference. Any failure jumps to Avviso_Errori and
    ''' leaves the form partly filled.
    ''' </summary>
    Private Sub riempifattura()
        On Error GoTo Avviso_Errori

        cancellafattura()

        Dim cmd As New MySqlCommand

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        cmd.Connection = objConnection
        ComboBox1.Enabled = True
        Dim stSQL As String
        Dim dbReaderF As MySqlDataReader

        stSQL = "SELECT Pagamento,ST,SIN,SIM,ARTIVA,IPC,MarchioCE FROM Fatture WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione=@Numerazione)"
        Dim cmdF As New MySqlCommand(stSQL, objConnection)
        cmdF.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmdF.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        cmdF.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        dbReaderF = cmdF.ExecuteReader
        ' If no invoice matches, Read returns False, the field access on the next line throws, and
        ' control passes to the error handler.
        dbReaderF.Read()
        ComboBox4.Text = dbReaderF(0) 'Pagamento
        TextBox15.Text = dbReaderF(1) 'ST
        TextBox16.Text = dbReaderF(2) 'SIN
        TextBox17.Text = dbReaderF(3) 'SIM
        ARTIVA = dbReaderF(4).ToString 'ARTIVA
        If dbReaderF(5) = 1 Then  'IPC
            CheckBox4.Checked = True
        Else
            CheckBox4.Checked = False
        End If
        If dbReaderF(6).ToString = "SI" Then  'Certificazine
            CheckBox5.Checked = True
        Else
            CheckBox5.Checked = False
        End If

        dbReaderF.Close()


        ' The ID is fetched with the same key as the header. If several rows share that key, the
        ' first one returned is used.
        stSQL = "SELECT ID FROM Fatture WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione=@Numerazione)"
        Dim cmdG As New MySqlCommand(stSQL, objConnection)
        cmdG.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmdG.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        cmdG.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        Dim dbReaderG As MySqlDataReader
        dbReaderG = cmdG.ExecuteReader
        dbReaderG.Read()
        Dim IDF As Integer = dbReaderG(0)
        dbReaderG.Close()

        RiempicomboIVA(IDF)

        ' An article is shown only when ARTIVA is non-empty. Its data comes from Table03, where
        ' Codice is matched against the invoice ID as text.
        If ARTIVA <> "" Then

            stSQL = "SELECT CampoA1,Note1 FROM Table03 WHERE Codice='" & IDF & "'"
            Dim cmd3 As New MySqlCommand(stSQL, objConnection)
            Dim dbReader3 As MySqlDataReader
            dbReader3 = cmd3.ExecuteReader
            dbReader3.Read()
            ComboBox6.Visible = True
            TextBox13.Visible = True
            TextBox13.Text = dbReader3(1).ToString     'Id articolo
            ComboBox6.Text = dbReader3(0).ToString
            dbReader3.Close()
        End If

        ' Reopens the shared connection only when it has been closed after the earlier steps.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        stSQL = "SELECT Giorno FROM Fatture WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione=@Numerazione)"
        Dim cmdH As New MySqlCommand(stSQL, objConnection)
        cmdH.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmdH.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        cmdH.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        Dim dbReaderH As MySqlDataReader
        dbReaderH = cmdH.ExecuteReader
        dbReaderH.Read()
        GIORNO = dbReaderH(0)

        dbReaderH.Close()


        ' PXX is set to 1 unconditionally below, so riempicampicliente always runs once the
        ' customer fields are filled.
        Dim PXX As Integer = 0

        stSQL = "SELECT count(*) FROM ClienteFattura WHERE Fattura = " & IDF & ""
        Dim cmd0 As New MySqlCommand(stSQL, objConnection)
        Dim dbReader0 As MySqlDataReader
        dbReader0 = cmd0.ExecuteReader
        dbReader0.Read()
        Dim nrecFAT As Integer = dbReader0(0)

        dbReader0.Close()


        ' The ComboBox8 entry is chosen by display text. With an empty RagSociale it is "Cognome
        ' Nome"; otherwise it is "RagSociale (Cognome Nome)", e.g. "ACME (X Y)".
        If nrecFAT > 0 Then
            stSQL = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteFattura WHERE Fattura=" & IDF & ""
            Dim cmd2 As New MySqlCommand(stSQL, objConnection)
            Dim dbReader2 As MySqlDataReader
            dbReader2 = cmd2.ExecuteReader
            dbReader2.Read()

            If dbReader2(0).ToString = "" Then
                ComboBox8.SelectedItem = dbReader2(1).ToString & " " & dbReader2(2).ToString
            Else
                ComboBox8.SelectedItem = dbReader2(0).ToString & " (" & dbReader2(1).ToString & " " & dbReader2(2).ToString & ")"
            End If

            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            dbReader2.Close()


        Else

            ' With no customer row, a placeholder with RagSociale "Nessun Dato" and Intestazione
            ' 'R' is inserted so that the read below always finds a row.
            stSQL = "INSERT INTO ClienteFattura (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & IDF & ",'Nessun Dato','','','','','','','','','','','R')"
            Dim cmdBF As New MySqlCommand(stSQL, objConnection)
            Dim dbReaderF2 As MySqlDataAdapter
            dbReaderF2 = cmdBF.ExecuteScalar


        End If

        ' Fills the customer text boxes by column position. Intestazione, the last column, is read
        ' but not shown.
        stSQL = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteFattura WHERE Fattura=" & IDF & ""
        Dim cmdb As New MySqlCommand(stSQL, objConnection)
        Dim dbReaderb As MySqlDataReader
        dbReaderb = cmdb.ExecuteReader
        dbReaderb.Read()
        TextBox20.Text = dbReaderb(0).ToString '"Ragione Sociale"
        TextBox19.Text = dbReaderb(1).ToString '"Cognome"
        TextBox21.Text = dbReaderb(2).ToString '"Nome"
        TextBox3.Text = dbReaderb(6).ToString '"Città"
        TextBox4.Text = dbReaderb(3).ToString '"Via"
        TextBox5.Text = dbReaderb(4).ToString '"Nmr."
        TextBox7.Text = dbReaderb(5).ToString '"CAP"
        TextBox18.Text = dbReaderb(9).ToString '"Stato"
        TextBox8.Text = dbReaderb(7).ToString '"Piva"
        TextBox9.Text = dbReaderb(8).ToString '"Cod. Fis."
        TextBox22.Text = dbReaderb(10).ToString '"Prov."
        dbReaderb.Close()

        PXX = 1

        If PXX = 1 Then riempicampicliente()

        ' Runs after the customer fields are set, on the same shared connection.
        riempirighefattura()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' Counting first means TextBox23 is written only when Table01 holds an order for this
        ' invoice. CampoA1 is matched against the ID as text.
        stSQL = "SELECT count(CampoA2) FROM Table01 WHERE CampoA1='" & IDF & "'"
        Dim cmdC As New MySqlCommand(stSQL, objConnection)
        Dim dbReaderC As MySqlDataReader
        dbReaderC = cmdC.ExecuteReader
        dbReaderC.Read()
        Dim NR As Integer = dbReaderC(0) 'ORDINE

        dbReaderC.Close()

        If NR > 0 Then

            stSQL = "SELECT CampoA2 FROM Table01 WHERE CampoA1='" & IDF & "'"
            Dim cmd01 As New MySqlCommand(stSQL, objConnection)
            Dim dbReader01 As MySqlDataReader
            dbReader01 = cmd01.ExecuteReader
            dbReader01.Read()

            TextBox23.Text = dbReader01(0).ToString   'ORDINE
            dbReader01.Close()

        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' Unlike the other two handlers, this one also closes the header reader if it is still open and
' closes the connection before leaving.
Avviso_Errori:
        If Err.Number <> 0 Then

            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine _
 & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim file As String = Application.StartupPath & "\Error.log"


            System.IO.File.AppendAllText(file, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & CStr(Err.Number) & " Line:" & CStr(Err.Erl) & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

            If dbReaderF IsNot Nothing AndAlso Not dbReaderF.IsClosed Then dbReaderF.Close()
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            Exit Sub

        End If
    End Sub

#End Region


End Class
