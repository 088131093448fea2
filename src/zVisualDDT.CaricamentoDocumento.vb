' Loads a stored DDT record from MySQL into the form through a cascade of combo boxes. riempimesi
' fills ComboBox9 with the months holding DDT rows for the year in ComboBox1. A month choice makes
' riempinumeri fill ComboBox7 with that month's numbers, and a number choice runs
' caricadatifattura, which calls riempifattura to fill the header, VAT, customer, rows, Table02
' extras and date. Every routine shares objConnection: each opens it only when closed, and each
' reader must be closed before the next command runs on it. The On Error routines report failures
' in a message box and append a line to Error.log in the startup folder.
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class zVisualDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Day of the loaded DDT, set by riempifattura from the Giorno column.
    ''' </summary>
    Private GIORNO As Integer
    ''' <summary>
    ''' FIVA1 to FIVA4 are the fallback rates RiempicomboIVA shows when reading IvaFatture fails.
    ''' </summary>
    Private FIVA1 As Integer
    Private FIVA2 As Integer
    Private FIVA3 As Integer
    Private FIVA4 As Integer

    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach to ComboBox9 and ComboBox7 events.
    ''' </summary>
    Friend WithEvents TextBox25 As System.Windows.Forms.TextBox
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TextBox26 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Runs two queries: one counts the distinct months for the year, and one lists them. The count
    ''' decides whether the month combo is filled and enabled or shows "Nessun DDT" and is disabled.
    ''' </summary>
    Private Sub riempimesi()
        On Error GoTo Err_Form
        'qui si riempe il combo box dei mesi in base ai risultati della select precedente
        'in pratica si selezionano i  mesi solo di quell'anno
        Dim SQLtext As String
        Dim objCmdSelect As New MySqlCommand
        ' The connection is opened only if closed, so a caller that already opened it keeps it;
        ' the routine closes it before returning on the normal path.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCmdSelect.Connection = objConnection
        'in SQLText mettiamo la query CHE CONTA I MESI DISTINTI DI QUELL'ANNO
        SQLtext = "SELECT count(*) FROM (SELECT DISTINCT Mese FROM DDT WHERE Anno=@Anno) AS T"
        'Utilizziamo uno strumento di interrogazione del Db MySqlcommand
        Dim SeleziOnaQuantiNumeriCèdentro As New MySqlCommand(SQLtext, objConnection)
        ' The year goes in as a parameter taken from the combo's text, so whatever text ComboBox1
        ' shows is what the query matches.
        SeleziOnaQuantiNumeriCèdentro.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        'Dichiarazione degli strumenti di LETTURA DEI DATI del Db
        Dim objReader As MySqlDataReader
        objReader = SeleziOnaQuantiNumeriCèdentro.ExecuteReader
        objReader.Read()
        Dim NumMesi As Integer
        ' count(*) comes back as a 64-bit number and is converted to Integer here; a value of 0
        ' selects the "Nessun DDT" branch below.
        NumMesi = objReader.Item(0)
        objReader.Close()
        'svuotiamo la COMBOBOX dei mesi
        ComboBox9.Items.Clear()
        'PRIMA DI FARE LA SOTTO LISTA MESI, VERIFICHIAMO SE C'E' QUALCHE DDT
        If NumMesi <> 0 Then
            'in SQLText mettiamo la query CHE SELEZIONA TUTTI I MESI DI QUELL'ANNO
            SQLtext = "SELECT Mese FROM (SELECT DISTINCT Mese FROM DDT WHERE Anno=@Anno) AS T"
            'Utilizziamo uno strumento di interrogazione del Db MySqlcommand
            Dim SeleziOnaComboMese As New MySqlCommand(SQLtext, objConnection)
            SeleziOnaComboMese.Parameters.AddWithValue("@Anno", ComboBox1.Text)
            'Dichiarazione degli strumenti di LETTURA DEI DATI del Db
            Dim objReadComboMese As MySqlDataReader
            'LEGGIAMO IN DB
            objReadComboMese = SeleziOnaComboMese.ExecuteReader
            ' Exactly NumMesi rows are read and the Read result is not tested, so this relies on
            ' the list query returning as many rows as the count query counted.
            For Contamesi = 0 To NumMesi - 1
                objReadComboMese.Read()
                ComboBox9.Items.Add(objReadComboMese.Item(0))
            Next
            objReadComboMese.Close()
            'facciamo apparire di default la scritta ..Selezionare...
            ComboBox9.Text = "Selezionare"
            'rendiamo ABILITATO il combo dei mesi
            ComboBox9.Enabled = True
        Else
            ComboBox9.Text = "Nessun DDT"
            ComboBox9.Enabled = False
        End If
        'si chiude il db
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
' The normal path also falls through to this label, but there Err.Number is 0 and nothing is shown
' or logged.
Err_Form:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & (Err.Number).ToString & " in Form " & Me.Name.ToString & _
                   vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' The log sits beside the executable, and AppendAllText creates it on first use.
            Dim ErrLog As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            ' Date and time are joined without zero padding, so for example minute 5 is written as
            ' ":5".
            File.AppendAllText(ErrLog, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & _
            Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & _
            " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
            'No errors
        End If
    End Sub
    ''' <summary>
    ''' Same two-step pattern as riempimesi, keyed on year (ComboBox1) and month (ComboBox9): count
    ''' the DDT numbers, then load them into ComboBox7 or disable it with "Nessun DDT".
    ''' </summary>
    Private Sub riempinumeri()
        On Error GoTo Err_Form
        Dim SQLtext As String
        Dim objCmdSelect As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCmdSelect.Connection = objConnection

        SQLtext = "SELECT count(*) FROM DDT WHERE Anno=@Anno AND Mese=@Mese"
        'Utilizziamo uno strumento di interrogazione del Db MySqlcommand
        Dim SeleziOnaQuantiFattureNumeroC As New MySqlCommand(SQLtext, objConnection)
        SeleziOnaQuantiFattureNumeroC.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        ' The month is the text of ComboBox9, so it must be one of the values riempimesi loaded;
        ' the placeholder text would match no rows.
        SeleziOnaQuantiFattureNumeroC.Parameters.AddWithValue("@Mese", ComboBox9.Text)
        'Dichiarazione degli strumenti di LETTURA DEI DATI del Db
        Dim objReader As MySqlDataReader
        objReader = SeleziOnaQuantiFattureNumeroC.ExecuteReader
        objReader.Read()
        Dim NumeroDDT As Integer
        NumeroDDT = objReader.Item(0)
        objReader.Close()
        ComboBox7.Items.Clear()
        ' With a count of 0 the list query is skipped, and ComboBox7 is disabled so no number can
        ' be chosen.
        If NumeroDDT <> 0 Then
            SQLtext = "SELECT Numero FROM DDT WHERE Anno=@Anno AND Mese=@Mese"
            Dim selezionafattureSql As New MySqlCommand(SQLtext, objConnection)
            selezionafattureSql.Parameters.AddWithValue("@Anno", ComboBox1.Text)
            selezionafattureSql.Parameters.AddWithValue("@Mese", ComboBox9.Text)
            Dim Dr As MySqlDataReader
            Dr = selezionafattureSql.ExecuteReader
            ' Reads as many rows as were counted, in whatever order the server returns them, since
            ' the query has no ORDER BY.
            For Controllo = 0 To NumeroDDT - 1
                Dr.Read()
                ComboBox7.Items.Add(Dr.Item(0))
            Next
            Dr.Close()
            ComboBox7.Text = "Selezionare"
            ComboBox7.Enabled = True
        Else
            ComboBox7.Text = "Nessun DDT"
            ComboBox7.Enabled = False
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
Err_Form:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & (Err.Number).ToString & " in Form " & Me.Name.ToString & _
                   vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim ErrLog As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            File.AppendAllText(ErrLog, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & _
            Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & _
            " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
            'No errors
        End If
    End Sub
    Private Sub ComboBox9_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged
        ' Skips the placeholder text that riempimesi puts in the box, so no lookup runs for the
        ' month "Selezionare".
        If ComboBox9.Text = "Selezionare" Then Exit Sub
        ' Enabled here first; riempinumeri disables the box again when the month has no DDT.
        ComboBox7.Enabled = True
        riempinumeri()
        ' cancellafattura runs after the new number list is loaded, once a different month is
        ' picked.
        cancellafattura()
    End Sub
    ''' <summary>
    ''' Any change of the selected number reloads the whole record through caricadatifattura.
    ''' </summary>
    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        caricadatifattura()

    End Sub

    ''' <summary>
    ''' Loads the chosen record, then derives the row and page counts from DataGridView1 as filled
    ''' by riempirighefattura.
    ''' </summary>
    Private Sub caricadatifattura()
        riempifattura()
        NumeroRighe = DataGridView1.RowCount
        ' Pages hold 20 rows and the 0.01 offset stops an exact multiple from adding a page: 20
        ' rows give Int(1.99)=1, 21 give Int(2.04)=2, 40 give Int(2.99)=2, and 0 rows give 0.
        NumPagine = Int(1 + ((DataGridView1.RowCount / 20) - 0.01))
        ' Enabled even when riempifattura hit an error, since its handler catches the error and
        ' returns normally.
        Button6.Enabled = True
    End Sub
    ''' <summary>
    ''' Reads the four VAT rates stored for the given DDT ID, shows them with a "%" suffix in column
    ''' 1 of the first four rows of DataGridView2, and passes them to riempiiva. Any exception
    ''' switches to the FIVA fallback values.
    ''' </summary>
    Private Sub RiempicomboIVA(ByVal IDF As Integer)

        ' Opens the connection but leaves it open; riempifattura, the caller, closes it at its
        ' end.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim objReaderC As MySqlDataReader = Nothing
        Try
            ' IDF is an Integer, so only digits are joined into the SQL text.
            Dim SeLeziOne = "SELECT iva1,iva2,iva3,iva4 FROM IvaFatture WHERE IDfattura=" & IDF & ""
            Dim SQLcomand As New MySqlCommand(SeLeziOne, objConnection)
            objReaderC = SQLcomand.ExecuteReader
            ' Read is not tested: when no IvaFatture row exists for the ID, Item throws and the
            ' Catch path runs.
            objReaderC.Read()
            DataGridView2.Rows(0).Cells(1).Value = objReaderC.Item(0) & "%"
            DataGridView2.Rows(1).Cells(1).Value = objReaderC.Item(1) & "%"
            DataGridView2.Rows(2).Cells(1).Value = objReaderC.Item(2) & "%"
            DataGridView2.Rows(3).Cells(1).Value = objReaderC.Item(3) & "%"
            ' The reader stays open until riempiiva returns; an exception from riempiiva also
            ' lands in the Catch, which calls riempiiva again with the fallback rates.
            riempiiva(objReaderC.Item(0), objReaderC.Item(1), objReaderC.Item(2), objReaderC.Item(3))
            objReaderC.Close()
        Catch ex As Exception
            'Qui si gestisce il problema del precedente inserimento record con errore, dove non è stato inserito il valore IVA
            If objReaderC IsNot Nothing AndAlso Not objReaderC.IsClosed Then objReaderC.Close()
            DataGridView2.Rows(0).Cells(1).Value = FIVA1 & "%"
            DataGridView2.Rows(1).Cells(1).Value = FIVA2 & "%"
            DataGridView2.Rows(2).Cells(1).Value = FIVA3 & "%"
            DataGridView2.Rows(3).Cells(1).Value = FIVA4 & "%"
            riempiiva(FIVA1, FIVA2, FIVA3, FIVA4)
        End Try

    End Sub


    ''' <summary>
    ''' Loads the note chosen in ComboBox1 (year) and ComboBox7 (number). The order is: clear the
    ''' fields, then header fields, VAT, day, customer, rows, Table02 extras and date. The
    ''' connection is closed at the end, or by the error handler.
    ''' </summary>
    Private Sub riempifattura()
        ' Any failure jumps to Err_Form, which also closes the connection.
        On Error GoTo Err_Form
        ' Fields are cleared before any query, so a failed load does not leave values from the
        ' previously shown record.
        cancellafattura()
        Dim SQLtext As String
        Dim objCmdSelect As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCmdSelect.Connection = objConnection
        'in SQLText mettiamo la query CHE SELEZIONA i DATI DEL DDT SCELTO IN BASE A NUMERO E ANNO (5 CAMPI)
        SQLtext = "SELECT Pagamento,ST,SIN,SIM,nota01 FROM DDT WHERE (Numero=@Numero AND Anno=@Anno)"
        'metto in sqlcomand il comando che legge l'SQLtext
        Dim SqlCommand05 As New MySqlCommand(SQLtext, objConnection)
        SqlCommand05.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        SqlCommand05.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        'con objReader05 faccio la vera e propria lettura
        Dim objReader05 As MySqlDataReader
        objReader05 = SqlCommand05.ExecuteReader
        'inizio la lettura
        objReader05.Read()

        ' Columns map by position: Pagamento, ST, SIN, SIM and nota01 fill ComboBox4 and
        ' TextBox15, 16, 17 and 23 in that order.
        ComboBox4.Text = objReader05.Item(0).ToString
        TextBox15.Text = objReader05.Item(1).ToString
        TextBox16.Text = objReader05.Item(2).ToString
        TextBox17.Text = objReader05.Item(3).ToString
        ' TextBox23 can be overwritten later by CampoA2 from Table02.
        TextBox23.Text = objReader05.Item(4).ToString
        objReader05.Close()
        'qui rileviamo l'ID della fattura selezionata
        SQLtext = "SELECT ID FROM DDT WHERE (Numero=@Numero AND Anno=@Anno)"
        Dim SqlCommand08 As New MySqlCommand(SQLtext, objConnection)
        SqlCommand08.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        SqlCommand08.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim objreader08 As MySqlDataReader
        objreader08 = SqlCommand08.ExecuteReader
        objreader08.Read()
        Dim IDFatture As Integer
        ' This ID links the DDT to IvaFatture, ClienteDDT and Table02 in the queries below.
        IDFatture = objreader08.Item(0)
        objreader08.Close()
        ' qui richiamiamo la funzione della visualizzazione dell'IVA e gli passiamo l'IDF attuale.
        RiempicomboIVA(IDFatture)
        ' qui devo prelevare il giorno della fattura
        SQLtext = "SELECT Giorno FROM DDT WHERE (Numero=@Numero AND Anno=@Anno)"
        Dim SqlCommand06 As New MySqlCommand(SQLtext, objConnection)
        SqlCommand06.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        SqlCommand06.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim objReader06 As MySqlDataReader
        objReader06 = SqlCommand06.ExecuteReader
        'inizio la lettura
        objReader06.Read()
        ' A NULL Giorno cannot convert to Integer and sends control to the handler.
        GIORNO = objReader06.Item(0)
        objReader06.Close()
        'inizio a riempire i dati del cliente partendo dalla tabella ClienteDDT dove sono già riportati tutti i dati
        Dim statokontrollo As Integer
        statokontrollo = 0
        SQLtext = "SELECT RagSociale,Cognome,Nome FROM ClienteDDT WHERE Fattura=" & IDFatture & ""
        Dim SelezionaSocietaCliente As New MySqlCommand(SQLtext, objConnection)
        Dim SCrClien As MySqlDataReader
        SCrClien = SelezionaSocietaCliente.ExecuteReader
        SCrClien.Read()
        ' The names are read and the reader closed before ComboBox8 changes, because its
        ' SelectedIndexChanged handler runs riempidaticlienti on this same connection.
        Dim RagSoc As String = SCrClien.Item(0).ToString, Cogn As String = SCrClien.Item(1).ToString, Nom As String = SCrClien.Item(2).ToString
        SCrClien.Close()
        ' Picks the combo entry format: with company R, surname C and name N, both R and C present
        ' gives "R (C N)", an empty R gives "C N", and an empty C gives R alone.
        If RagSoc <> "" And Cogn <> "" Then
            ComboBox8.SelectedItem = RagSoc & " (" & Cogn & " " & Nom & ")"
        Else
            If RagSoc = "" And Cogn <> "" Then
                ComboBox8.SelectedItem = Cogn & " " & Nom
            Else
                ComboBox8.SelectedItem = RagSoc
            End If
        End If
        ' Reopened if the ComboBox8 handler closed the connection while selecting the customer.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        SQLtext = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteDDT WHERE Fattura=" & IDFatture & ""
        Dim SelezionaCf As New MySqlCommand(SQLtext, objConnection)
        Dim SerCf As MySqlDataReader
        ' Fields are read by position, so reordering the SELECT list shifts values into the wrong
        ' text boxes.
        SerCf = SelezionaCf.ExecuteReader
        SerCf.Read()
        TextBox20.Text = SerCf.Item(0).ToString ' azienda
        TextBox19.Text = SerCf.Item(1).ToString ' cognome
        TextBox21.Text = SerCf.Item(2).ToString ' nome
        TextBox3.Text = SerCf.Item(5).ToString 'CAP
        TextBox4.Text = SerCf.Item(4).ToString ' civico
        TextBox5.Text = SerCf.Item(3).ToString 'via
        TextBox7.Text = SerCf.Item(6).ToString 'Città
        TextBox18.Text = SerCf.Item(7).ToString ' IVA
        TextBox8.Text = SerCf.Item(8).ToString ' CF
        TextBox9.Text = SerCf.Item(9).ToString ' stato
        TextBox22.Text = SerCf.Item(10).ToString 'provincia
        SerCf.Close()
        ' Reaching this point means the customer read succeeded, because any earlier failure jumps
        ' to Err_Form; the test below therefore always passes.
        statokontrollo = 1
        If statokontrollo = 1 Then
            riempicampicliente()
        End If
        'qui si riempe i dati visualizzati a video
        riempirighefattura()

        ' Reopened in case the calls above left the connection closed.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' count(CampoA2) counts only rows whose CampoA2 is not NULL. If CampoA2 is NULL, this
        ' block is skipped, even when a Table02 row exists; the blocks after it count the row.
        SQLtext = "SELECT count(CampoA2) FROM Table02 WHERE CampoA1='" & IDFatture & "'"
        Dim IfExisteCampo02 As MySqlCommand
        IfExisteCampo02 = New MySqlCommand(SQLtext, objConnection)
        Dim objReifExisteCampo02 As MySqlDataReader
        objReifExisteCampo02 = IfExisteCampo02.ExecuteReader
        Dim numertLeggiC2 As Integer
        objReifExisteCampo02.Read()
        numertLeggiC2 = objReifExisteCampo02.Item(0)
        objReifExisteCampo02.Close()
        If numertLeggiC2 > 0 Then
            SQLtext = "SELECT CampoA2 FROM Table02 WHERE CampoA1='" & IDFatture & "'"
            Dim SelezionaCampo02 As MySqlCommand
            SelezionaCampo02 = New MySqlCommand(SQLtext, objConnection)
            Dim objRESelezionaCampo02 As MySqlDataReader
            objRESelezionaCampo02 = SelezionaCampo02.ExecuteReader
            objRESelezionaCampo02.Read()
            ' Replaces the nota01 value shown in TextBox23 when a non-NULL CampoA2 exists.
            TextBox23.Text = objRESelezionaCampo02.Item(0).ToString
            objRESelezionaCampo02.Close()
        End If
        ' Each later block recounts all Table02 rows for the ID, compared as quoted text, and
        ' reads a field only from the first matching row.
        SQLtext = "SELECT count(*) FROM Table02 WHERE CampoA1='" & IDFatture & "'"
        Dim IfExisteCampo03 As MySqlCommand
        IfExisteCampo03 = New MySqlCommand(SQLtext, objConnection)
        Dim objReifExisteCampo03 As MySqlDataReader
        objReifExisteCampo03 = IfExisteCampo03.ExecuteReader
        Dim numeroC3 As Integer
        objReifExisteCampo03.Read()
        numeroC3 = objReifExisteCampo03.Item(0)
        objReifExisteCampo03.Close()
        If numeroC3 > 0 Then
            SQLtext = "SELECT CampoA3 FROM Table02 WHERE CampoA1='" & IDFatture & "'"
            Dim SelezionaCampo03 As MySqlCommand
            SelezionaCampo03 = New MySqlCommand(SQLtext, objConnection)
            Dim objRESelezionaCampo03 As MySqlDataReader
            objRESelezionaCampo03 = SelezionaCampo03.ExecuteReader
            objRESelezionaCampo03.Read()
            ' CampoA3, CampoA4 and CampoA5 go to TextBox26, TextBox25 and TextBox24; a NULL field
            ' becomes an empty string through ToString.
            TextBox26.Text = objRESelezionaCampo03.Item(0).ToString
            objRESelezionaCampo03.Close()
        End If
        SQLtext = "SELECT count(*) FROM Table02 WHERE CampoA1='" & IDFatture & "'"
        Dim IfExisteCampo04 As MySqlCommand
        IfExisteCampo04 = New MySqlCommand(SQLtext, objConnection)
        Dim objReifExisteCampo04 As MySqlDataReader
        objReifExisteCampo04 = IfExisteCampo04.ExecuteReader
        Dim numeroC4 As Integer
        objReifExisteCampo04.Read()
        numeroC4 = objReifExisteCampo04.Item(0)
        objReifExisteCampo04.Close()
        If numeroC4 > 0 Then
            SQLtext = "SELECT CampoA4 FROM Table02 WHERE CampoA1='" & IDFatture & "'"
            Dim SelezionaCampo04 As MySqlCommand
            SelezionaCampo04 = New MySqlCommand(SQLtext, objConnection)
            Dim objRESelezionaCampo04 As MySqlDataReader
            objRESelezionaCampo04 = SelezionaCampo04.ExecuteReader
            objRESelezionaCampo04.Read()
            TextBox25.Text = objRESelezionaCampo04.Item(0).ToString
            objRESelezionaCampo04.Close()
        End If
        SQLtext = "SELECT count(*) FROM Table02 WHERE CampoA1='" & IDFatture & "'"
        Dim IfExisteCampo05 As MySqlCommand
        IfExisteCampo05 = New MySqlCommand(SQLtext, objConnection)
        Dim objReifExisteCampo05 As MySqlDataReader
        objReifExisteCampo05 = IfExisteCampo05.ExecuteReader
        Dim numerTLeggiC5 As Integer
        objReifExisteCampo05.Read()
        numerTLeggiC5 = objReifExisteCampo05.Item(0)
        objReifExisteCampo05.Close()
        If numerTLeggiC5 > 0 Then
            SQLtext = "SELECT CampoA5 FROM Table02 WHERE CampoA1='" & IDFatture & "'"
            Dim SelezionaCampo05 As MySqlCommand
            SelezionaCampo05 = New MySqlCommand(SQLtext, objConnection)
            Dim objRESelezionaCampo05 As MySqlDataReader
            objRESelezionaCampo05 = SelezionaCampo05.ExecuteReader
            objRESelezionaCampo05.Read()
            TextBox24.Text = objRESelezionaCampo05.Item(0).ToString
            objRESelezionaCampo05.Close()
        End If
        SQLtext = "SELECT count(*) FROM Table02 WHERE CampoA1='" & IDFatture & "'"
        Dim IfExisteCampo01 As MySqlCommand
        IfExisteCampo01 = New MySqlCommand(SQLtext, objConnection)
        Dim objReifExisteCampo01 As MySqlDataReader
        objReifExisteCampo01 = IfExisteCampo01.ExecuteReader
        Dim ifexistecampoa1 As Integer
        objReifExisteCampo01.Read()
        ifexistecampoa1 = objReifExisteCampo01.Item(0)
        objReifExisteCampo01.Close()
        If ifexistecampoa1 > 0 Then
            SQLtext = "SELECT Data01 FROM Table02 WHERE CampoA1='" & IDFatture & "'"
            Dim SelCampoA1 As MySqlCommand
            SelCampoA1 = New MySqlCommand(SQLtext, objConnection)
            Dim objResSelCampoA1 As MySqlDataReader
            objResSelCampoA1 = SelCampoA1.ExecuteReader
            Dim TrySTri As String
            objResSelCampoA1.Read()
            ' A NULL Data01 becomes an empty string, which fails TryParse and falls to today's
            ' date.
            TrySTri = objResSelCampoA1.Item(0).ToString
            Dim DataCome As Date
            If Date.TryParse(TrySTri, DataCome) Then
                ' Converts the same string TryParse accepted, so this conversion uses the same
                ' current culture.
                DataCome = CType(TrySTri, Date)
            Else
                ' Builds a day/month/year string and converts it implicitly with the current
                ' culture; for example day 7 and month 2 become "7/2/" plus the year.
                DataCome = Date.Today.Day & "/" & Date.Today.Month & "/" & Date.Today.Year
            End If
            ' A date outside the picker's MinDate to MaxDate range throws and goes to the handler.
            DateTimePicker1.Value = DataCome
            objResSelCampoA1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
Err_Form:
        If Err.Number <> 0 Then
            ' Closing here also closes any reader left open by the failing step, so the next load
            ' starts on a closed connection.
            If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
            MsgBox("Unexpected error" & (Err.Number).ToString & " in Form " & Me.Name.ToString & _
                   vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim ErrLog As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            File.AppendAllText(ErrLog, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & _
            Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & _
            " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
            'No errors
        End If
    End Sub

End Class
