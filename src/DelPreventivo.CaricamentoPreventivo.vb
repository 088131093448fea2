' Loads a saved quote from the Preventivi tables into this form through one shared connection,
' objConnection, opened on demand and closed at the end of each loader. Choosing a year and month
' in ComboBox1 and ComboBox9 runs riempinumeri, which fills ComboBox7 with that month's quote
' numbers. Choosing a number runs caricadatifattura, which calls riempifattura and then derives
' row and page counts from DataGridView1. riempifattura finds the quote by ComboBox7.Text and
' ComboBox1.Text, so both must be set first. It then reads the quote's header, ID, rates, day,
' customer and heading, inserting placeholder customer and heading rows when they are missing.
Imports System.data.OleDb
Partial Public Class DelPreventivo
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Holds the Giorno column of the loaded quote; riempifattura sets it on each load.
    ''' </summary>
    Dim GIORNO As Integer

    ''' <summary>
    ''' Both values are set by caricadatifattura only after DataGridView1 has been refilled.
    ''' </summary>
    Dim NumeroRighe As Integer
    Dim NumPagine As Integer

    ''' <summary>
    ''' Fallback rates that RiempicomboIVA shows and passes to riempiiva when the IvaPreventivi row
    ''' can't be read; this file only reads them.
    ''' </summary>
    Dim FIVA1 As Integer
    Dim FIVA2 As Integer
    Dim FIVA3 As Integer
    Dim FIVA4 As Integer
  

    ''' <summary>
    ''' Counts the quotes for the chosen year and month first, and uses that count to bound the read
    ''' loop and to decide whether ComboBox7 stays enabled. On any error On Error jumps to errore,
    ''' skipping the connection close further down.
    ''' </summary>
    Private Sub riempinumeri()
        On Error GoTo errore
        Dim comando As New OleDbCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        comando.Connection = objConnection

        'controllo quanti numeri ci sono in un anno particolare 
        Dim sqlN As String = "SELECT count(*) FROM Preventivi WHERE Anno=? AND Mese=?"
        Dim objCommand1 As New OleDbCommand(sqlN, objConnection)
        objCommand1.Parameters.AddWithValue("Anno", ComboBox1.Text)
        objCommand1.Parameters.AddWithValue("Mese", ComboBox9.Text)
        Dim objReader1 As OleDbDataReader
        objReader1 = objCommand1.ExecuteReader()
        objReader1.Read()
        Dim NRIGHE As Integer = objReader1.Item(0)
        objReader1.Close()
        ComboBox7.Items.Clear()
        ' With zero matches ComboBox7 is disabled and shows a message instead of a number, so no
        ' quote can be chosen for that month.
        If NRIGHE <> 0 Then

            Dim sqlC As String = "SELECT Numero FROM Preventivi WHERE Anno=? AND Mese=?"
            Dim objCommand As New OleDbCommand(sqlC, objConnection)
            objCommand.Parameters.AddWithValue("Anno", ComboBox1.Text)
            objCommand.Parameters.AddWithValue("Mese", ComboBox9.Text)

            Dim objReader As OleDbDataReader
            objReader = objCommand.ExecuteReader()
            ' One Read per counted row: if three quotes match, exactly three numbers are added, in
            ' the order the query returns them.
            For a As Integer = 0 To NRIGHE - 1
                objReader.Read()
                ComboBox7.Items.Add(objReader.Item(0))
            Next
            objReader.Close()

            ' Setting SelectedIndex to 0 raises ComboBox7_SelectedIndexChanged, so the first quote
            ' of the month loads at once; otherwise the user must pick one.
            If ComboBox9.Enabled = True Then
                ComboBox7.SelectedIndex = 0
            Else
                ComboBox7.Text = "Selezionare"
            End If
            ComboBox7.Enabled = True
        Else
            ComboBox7.Text = "Nessuna preventivo"
            ComboBox7.Enabled = False
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
' Reached both by normal fall-through and by an error jump; Err.Number is 0 only in the first
' case, so the message and log entry appear only after a real error.
errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Str(Err.Number) + " in Form " + Me.Name.ToString + Chr(13) + Chr(10) + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim PathDest As String = Application.StartupPath + "\Error.log"
            ' Appends one line per error to Error.log beside the executable, as day/month/year,
            ' hour:minute, error number, Erl and description; Erl is 0 unless the failing
            ' statement carries a line number.
            System.IO.File.AppendAllText(PathDest, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " + Err.Description + vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Discarding every keystroke keeps ComboBox9 selection-only, so its Text always matches a list
    ''' item or the placeholder.
    ''' </summary>
    Private Sub ComboBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox9.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Clears the loaded quote whenever the month changes, and refills the number list only when a
    ''' real month rather than "Selezionare" is chosen.
    ''' </summary>
    Private Sub ComboBox9_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged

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
    ''' Loads the chosen quote, enables the customer list ComboBox8, and only then runs
    ''' controlloradiobutton, so it sees the freshly loaded data.
    ''' </summary>
    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        caricadatifattura()
        ComboBox8.Enabled = True
   
        Call controlloradiobutton()
    End Sub

    Private Sub caricadatifattura()
        riempifattura()
        NumeroRighe = DataGridView1.RowCount
        ' Assumes 20 rows per page. For 20 rows, 1 + (1 − 0.01) = 1.99, which gives 1 page; for 21
        ' rows, 1 + 1.04 = 2.04, which gives 2. For 0 rows, Int(0.99) gives 0 pages.
        NumPagine = Int(1 + (DataGridView1.RowCount / 20 - 0.01))
        'Riempi le variabili che vengono utilizzate in fase di stampa
        Button6.Enabled = True
    End Sub

    ''' <summary>
    ''' Reads the four rates stored for quote IDF, shows them with a "%" suffix in column 1 of the
    ''' first four rows of DataGridView2, and passes the raw values to riempiiva. DataGridView2 must
    ''' already have at least four rows. Any exception, including Item failing when no row exists,
    ''' switches to the FIVA1–FIVA4 values.
    ''' </summary>
    Private Sub RiempicomboIVA(ByVal IDF As Integer)
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Try
            Dim sql2 As Object = "SELECT iva1,iva2,iva3,iva4 FROM IvaPreventivi WHERE IDfattura=" & IDF & ""
            Dim objCommand1 As New OleDbCommand(sql2, objConnection)
            Dim objReader2 As OleDbDataReader
            objReader2 = objCommand1.ExecuteReader()
            objReader2.Read()

            DataGridView2.Rows(0).Cells(1).Value = objReader2.Item(0) & "%"
            DataGridView2.Rows(1).Cells(1).Value = objReader2.Item(1) & "%"
            DataGridView2.Rows(2).Cells(1).Value = objReader2.Item(2) & "%"
            DataGridView2.Rows(3).Cells(1).Value = objReader2.Item(3) & "%"

            riempiiva(objReader2.Item(0), objReader2.Item(1), objReader2.Item(2), objReader2.Item(3))

            objReader2.Close()
        Catch ex As Exception
            DataGridView2.Rows(0).Cells(1).Value = FIVA1.ToString & "%"
            DataGridView2.Rows(1).Cells(1).Value = FIVA2.ToString & "%"
            DataGridView2.Rows(2).Cells(1).Value = FIVA3.ToString & "%"
            DataGridView2.Rows(3).Cells(1).Value = FIVA4.ToString & "%"
            riempiiva(FIVA1, FIVA2, FIVA3, FIVA4)
        End Try
    End Sub

    ''' <summary>
    ''' Main loader for the quote selected in ComboBox7. Each step issues its own query keyed by
    ''' Numero and Anno or by the quote ID, in an order later steps depend on.
    ''' </summary>
    Private Sub riempifattura()

        'riempo la datagrid con le voci della fattura scelta 
        'apro il database delle fatture
        On Error GoTo errore
        ' Clears the previous quote before anything is read, so fields from an earlier quote don't
        ' remain if a query below fails.
        cancellafattura()
        Dim comando As New OleDbCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        comando.Connection = objConnection

        ComboBox1.Enabled = True

        'Prima recupero i dati dalla tabella Preventivi
        Dim sqlC As String = "SELECT Pagamento,ST,SIN,SIM,ARTIVA FROM Preventivi WHERE (Numero=? AND Anno=?)"
        Dim objCommand As New OleDbCommand(sqlC, objConnection)
        objCommand.Parameters.AddWithValue("Numero", ComboBox7.Text)
        objCommand.Parameters.AddWithValue("Anno", ComboBox1.Text)
        Dim objReader As OleDbDataReader
        objReader = objCommand.ExecuteReader()

        objReader.Read()

        ' CStr on a DBNull field raises an error, which jumps to errore and stops the load at this
        ' point.
        ComboBox4.Text = CStr(objReader.Item(0))
        TextBox15.Text = CStr(objReader.Item(1))
        TextBox16.Text = CStr(objReader.Item(2))
        TextBox17.Text = CStr(objReader.Item(3))
        Dim ARTIVA As Object = objReader.Item(4).ToString
        objReader.Close()



        Dim sql As String = "SELECT ID FROM Preventivi WHERE (Numero=? AND Anno=?)"
        Dim obj As New OleDbCommand(sql, objConnection)
        obj.Parameters.AddWithValue("Numero", ComboBox7.Text)
        obj.Parameters.AddWithValue("Anno", ComboBox1.Text)
        Dim obr As OleDbDataReader
        obr = obj.ExecuteReader()
        obr.Read()
        ' IDF is the key for every later lookup: IvaPreventivi.IDfattura,
        ' ClientePreventivo.Fattura, IntestazionePreventivi.Fattura and, as text, Table01.CampoA5.
        Dim IDF As Integer = obr.Item(0)
        obr.Close()

        'chiudo e riapro per caricare i dati IVA nella datagrid2
        Call RiempicomboIVA(IDF)

        'caso in cui capita che per sbaglio sia stato caricato un file con più aliquote e per errore sia rimasto nella riga le
        'iva1 = xx
        'iva2 =
        'iva3 =
        'iva4 =
        If ARTIVA <> "" Then
        End If
        'Dopo apro la tabella del giorno mi copio il giorno di creazione 
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim sql0 As String = "SELECT Giorno FROM Preventivi WHERE (Numero=? AND Anno=?)"
        Dim objCommand0 As New OleDbCommand(sql0, objConnection)
        objCommand0.Parameters.AddWithValue("Numero", ComboBox7.Text)
        objCommand0.Parameters.AddWithValue("Anno", ComboBox1.Text)
        Dim objReader0 As OleDbDataReader
        objReader0 = objCommand0.ExecuteReader()
        objReader0.Read()
        ' Stores the quote's day in the GIORNO field, replacing the value from any previous load.
        GIORNO = objReader0.Item(0)
        objReader0.Close()

        'controllo se sono gia stati inseriti i dati 
        Dim NR1 As Integer
        Dim NR2 As Integer
        Dim NR4 As Object

        NR2 = 0
        ' Counts the customer rows for this quote; the reads at the end of this method need at
        ' least one row.
        Dim sql4 As String = "SELECT count(*) FROM ClientePreventivo WHERE Fattura=" + IDF.ToString + ""
        Dim obr4 As New OleDbCommand(sql4, objConnection)
        Dim obj4 As OleDbDataReader
        obj4 = obr4.ExecuteReader()
        obj4.Read()
        NR1 = obj4.Item(0)
        obj4.Close()

        If NR1 <= 0 Then
            ' A missing customer gets a placeholder row with "Dati non corretti" names and
            ' Intestazione 'R', so the customer queries below always find a row.
            sql4 = "INSERT INTO ClientePreventivo (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" + IDF.ToString + ",'Dati non corretti','Dati non corretti','Dati non corretti','','','','','','','','','R')"
            Dim obr3 As New OleDbCommand(sql4, objConnection)
            Dim N2 As OleDbDataAdapter
            N2 = obr3.ExecuteScalar()
        End If

        'check se ci sono i dati della ditta altrimenti vengono  copiati quelli
        'presenti attualmente
        sql4 = "SELECT count(*) FROM IntestazionePreventivi WHERE Fattura=" + IDF.ToString + ""
        Dim obr5 As New OleDbCommand(sql4, objConnection)
        Dim obj5 As OleDbDataReader
        obj5 = obr5.ExecuteReader()
        obj5.Read()
        Dim NR5 As Integer = obj5.Item(0)
        obj5.Close()

        If NR5 <= 0 Then

            ' The company details are copied into this quote's heading only when Datipreventivi
            ' has exactly one row; with zero or several rows an all-empty heading row is inserted.
            sql4 = "SELECT count(*) FROM Datipreventivi"
            Dim obr6 As New OleDbCommand(sql4, objConnection)
            Dim obj6 As OleDbDataReader
            obj6 = obr6.ExecuteReader()
            obj6.Read()
            NR4 = obj6.Item(0)
            obj6.Close()

            Dim Dnome, DVia, DCAP, DCitta, DStato, DPiva, DADP, DCF, Dreg, DLogo As String
            If NR4 = 1 Then

                sql4 = "SELECT * FROM Datipreventivi"
                Dim obr9 As New OleDbCommand(sql4, objConnection)
                Dim obj9 As OleDbDataReader
                obj9 = obr9.ExecuteReader()
                obj9.Read()

                ' Columns are read by position in SELECT * (1 to 10), so reordering Datipreventivi
                ' shifts every value. Single quotes are doubled because the values are placed
                ' inside SQL string literals.
                Dnome = obj9.Item(1).ToString.Replace("'", "''")
                DVia = obj9.Item(2).ToString.Replace("'", "''")
                DCitta = obj9.Item(3).ToString.Replace("'", "''")
                DStato = obj9.Item(4).ToString.Replace("'", "''")
                DCAP = obj9.Item(5).ToString.Replace("'", "''")
                Dreg = obj9.Item(6).ToString.Replace("'", "''")
                DPiva = obj9.Item(7).ToString.Replace("'", "''")
                DADP = obj9.Item(8).ToString.Replace("'", "''")
                DCF = obj9.Item(9).ToString.Replace("'", "''")
                DLogo = obj9.Item(10).ToString.Replace("'", "''")

                obj9.Close()
                ' Values are matched to the column list purely by position, so changing the order
                ' of either list moves data into different columns.
                sql4 = "INSERT INTO IntestazionePreventivi (Fattura,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (" + IDF.ToString + ",'" + Dnome + "','" + DVia + "','" + DCitta + "','" + DStato + "','" + DCAP + "','" + Dreg + "','" + DPiva + "','" + DADP + "','" + DCF + "','" + DLogo + "')"
              
              
                Dim obr8 As New OleDbCommand(sql4, objConnection)
                Dim N11 As OleDbDataAdapter
                N11 = obr8.ExecuteScalar()
            Else
                sql4 = "INSERT INTO IntestazionePreventivi (Fattura,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (" + IDF.ToString + ",'','','','','','','','','','')"
                Dim obr7 As New OleDbCommand(sql4, objConnection)
                Dim N1 As OleDbDataAdapter
                N1 = obr7.ExecuteScalar()
            End If
        End If

        ' Builds the text to select in ComboBox8: "Cognome Nome" when RagSociale is empty,
        ' otherwise "RagSociale (Cognome Nome)", for example "A (B C)". The selection changes only
        ' if ComboBox8 already holds that exact string.
        sqlC = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClientePreventivo WHERE Fattura=" + IDF.ToString + ""
        Dim objCommand1 As New OleDbCommand(sqlC, objConnection)
        Dim objReader1 As OleDbDataReader
        objReader1 = objCommand1.ExecuteReader()
        objReader1.Read()

        If objReader1.Item(0).ToString = "" Then
            ComboBox8.SelectedItem = objReader1.Item(1).ToString + " " + objReader1.Item(2).ToString
        Else
            ComboBox8.SelectedItem = objReader1.Item(0).ToString + " (" + objReader1.Item(1).ToString + " " + objReader1.Item(2).ToString + ")"
        End If
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        'prima carico i dati che ho in archivio
        sqlC = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClientePreventivo WHERE Fattura=" + IDF.ToString + ""
        Dim objCommand2 As New OleDbCommand(sqlC, objConnection)
        Dim objReader2 As OleDbDataReader
        objReader2 = objCommand2.ExecuteReader()
        objReader2.Read()
        ' Fields are taken by index from the SELECT list; for example, index 6 is Città, which
        ' goes to TextBox3.
        TextBox20.Text = objReader2.Item(0).ToString
        TextBox19.Text = objReader2.Item(1).ToString
        TextBox21.Text = objReader2.Item(2).ToString
        TextBox3.Text = objReader2.Item(6).ToString
        TextBox4.Text = objReader2.Item(3).ToString
        TextBox5.Text = objReader2.Item(4).ToString
        TextBox7.Text = objReader2.Item(5).ToString
        TextBox18.Text = objReader2.Item(9).ToString
        TextBox8.Text = objReader2.Item(7).ToString
        TextBox9.Text = objReader2.Item(8).ToString
        TextBox22.Text = objReader2.Item(10).ToString
        objReader2.Close()
        NR2 = 1

        objReader1.Close()
        ' After the customer boxes are filled, riempicampicliente runs and then riempirighefattura
        ' loads the quote lines.
        If NR2 = 1 Then
            riempicampicliente()
        End If
        riempirighefattura()

        'controllo se c'e gia stato inserito qualcosa nella Table01
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' CampoA5 is compared with IDF as quoted text; TextBox23 is set only when at least one row
        ' matches, and it takes the first row's CampoA6.
        Dim sql8 As String = "SELECT count(CampoA6) FROM Table01 WHERE CampoA5='" + IDF.ToString + "'"
        Dim objCommandx As New OleDbCommand(sql8, objConnection)
        Dim objReaderx As OleDbDataReader
        objReaderx = objCommandx.ExecuteReader()
        objReaderx.Read()
        Dim NRx As Integer = objReaderx.Item(0)
        objReaderx.Close()

        If NRx > 0 Then
            Dim sql5 As String = "SELECT CampoA6 FROM Table01 WHERE CampoA5='" + IDF.ToString + "'"
            Dim objCommand3 As New OleDbCommand(sql5, objConnection)
            Dim objReader4 As OleDbDataReader
            objReader4 = objCommand3.ExecuteReader()
            objReader4.Read()
            TextBox23.Text = objReader4.Item(0).ToString
            objReader4.Close()
        End If
        ' Closes the connection on the success path only; an error jumps past this line.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

errore:
        ' Same reporting as in riempinumeri: a message box, then one line appended to Error.log,
        ' only when an error caused the jump.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Str(Err.Number) + " in Form " + Me.Name.ToString + Chr(13) + Chr(10) + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim PathDest As String = Application.StartupPath + "\Error.log"
            System.IO.File.AppendAllText(PathDest, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " + Err.Description + vbCrLf)
        Else
        End If

    End Sub

End Class
