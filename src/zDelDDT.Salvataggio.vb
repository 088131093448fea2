' Saves changes to a stored DDT record and refills the month list whenever a year is chosen.
' emettifattura first looks up the record's ID from the number and year combos. That ID keys every
' later statement: the head row, the IntestazioneDDT and ClienteDDT rows, the replaced
' ContenutoDDT lines and the Operazioni log entry. Picking a year in ComboBox1 clears the number
' combo and calls riempimesi, which rebuilds ComboBox9 from the distinct months stored for that
' year. Every query shares the form's objConnection, opening it when closed and closing it when
' done.
Imports MySql.Data.MySqlClient
Imports MySql.Data
Imports System.IO
Partial Class zDelDDT
    Inherits System.Windows.Forms.Form

    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Concatenated straight into the Giorno column of the head UPDATE, so as an Integer it always
    ''' appears in the SQL text as a bare number.
    ''' </summary>
    Dim GIORNO As Integer

    ''' <summary>
    ''' Runs in a fixed order: find the ID, update the head, update the header, update the client,
    ''' replace the lines, then log. Only Numero and Anno find the record, so both combos must match
    ''' an existing DDT row before this is called.
    ''' </summary>
    Private Sub emettifattura()
        Dim objCommand, objCommand5, objCommand1, objCommand2, objCommand7, objCommand8 As MySqlCommand
        Dim DataReader, DataReader4 As MySqlDataReader
        Dim DataReader5, DataReader7, DataReader8 As MySqlDataReader

        Dim Data As Date
        Dim giornoCorrente, mese, anno As Integer

        Dim ragsoc As String = "", cognome As String = "", nome As String = "", via As String = "", num As String = "", cap As String = "", città As String = "", stato As String = "", piva As String = "", cf As String = "", prov As String = "", logo As String = ""
        Dim reg As String = "", iva As Double
        Dim sql, sql1, SQL2, SSQL3 As String
        Dim mensile, giornaliero As String
        Dim textboxn As String
        Dim textbox0, textbox1, textbox10 As String
        Dim IDfatture As Integer
        Dim descrizione, un, qtà, prezzo, sconto, aliquota, totale, righe As String, iva1, CODICE As String
        Dim ssql As String
        ' Any runtime error jumps to errorHandler and skips the remaining steps; statements
        ' already executed stay in the database, as no transaction wraps them.
        On Error GoTo errorHandler
        objCommand1 = New MySqlCommand

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCommand1.Connection = objConnection

        Data = Date.Now.Date
        giornoCorrente = Data.Day
        mese = Data.Month
        anno = Data.Year

        'RICAVO L'id della fatture
        sql = "SELECT ID FROM DDT WHERE Numero=@numero AND Anno=@anno"
        Dim objCommand10 As New MySqlCommand(sql, objConnection)
        objCommand10.Parameters.AddWithValue("@numero", ComboBox7.Text)
        objCommand10.Parameters.AddWithValue("@anno", ComboBox1.Text)
        Dim DataReader10 As MySqlDataReader
        DataReader10 = objCommand10.ExecuteReader
        ' If no row matches, Read returns False and Item(0) raises an error, which reaches
        ' errorHandler before anything is written; if several rows match, only the first ID is
        ' used.
        DataReader10.Read()
        IDfatture = DataReader10.Item(0)
        DataReader10.Close()

        'UPDATE DELLA TESTA NELLA TABELLA FATTURE
        sql = "UPDATE DDT SET Numero=@numero,Giorno=" & GIORNO & ",Mese=@mese,Anno=@anno,Pagamento=@pagamento,ST=@st,SIN=@sin,SIM=@sim WHERE ID=" & IDfatture & ""
        Dim objCommand6 As New MySqlCommand(sql, objConnection)
        objCommand6.Parameters.AddWithValue("@numero", ComboBox7.Text)
        objCommand6.Parameters.AddWithValue("@mese", ComboBox9.Text)
        objCommand6.Parameters.AddWithValue("@anno", ComboBox1.Text)
        objCommand6.Parameters.AddWithValue("@pagamento", ComboBox4.Text)
        objCommand6.Parameters.AddWithValue("@st", TextBox15.Text)
        objCommand6.Parameters.AddWithValue("@sin", TextBox16.Text)
        objCommand6.Parameters.AddWithValue("@sim", TextBox17.Text)
        Dim DataReader6 As MySqlDataAdapter
        DataReader6 = objCommand6.ExecuteScalar

        'RICAVO LA DITTA DAI DATI MEMORIZZATI SE NON è SELEZIONATA UNA IN PARTICOLARE
        sql = "SELECT count(*) FROM DatiDDT"
        Dim objCommand9 As New MySqlCommand(sql, objConnection)
        Dim DataReader9 As MySqlDataReader
        Dim conteggio As Object
        DataReader9 = objCommand9.ExecuteReader
        DataReader9.Read()
        conteggio = DataReader9.Item(0)
        DataReader9.Close()
        ' The company data is loaded only when DatiDDT holds exactly one row. With 0 or 2 rows the
        ' variables keep their empty-string defaults, and the header update below writes blanks.
        If conteggio = 1 Then
            sql = "SELECT * FROM DatiDDT"
            Dim objCommand11 As New MySqlCommand(sql, objConnection)
            Dim DataReader11 As MySqlDataReader
            DataReader11 = objCommand11.ExecuteReader
            DataReader11.Read()
            ' Columns are read by position 1 to 10, so this mapping depends on the column order of
            ' DatiDDT.
            nome = DataReader11.Item(1).ToString
            via = DataReader11.Item(2).ToString
            num = DataReader11.Item(3).ToString
            cap = DataReader11.Item(4).ToString
            città = DataReader11.Item(5).ToString
            stato = DataReader11.Item(6).ToString
            piva = DataReader11.Item(7).ToString
            cf = DataReader11.Item(8).ToString
            reg = DataReader11.Item(9).ToString
            logo = DataReader11.Item(10).ToString
            DataReader11.Close()
        End If

        'UPDATE DELL'INTESTAZIONE NELLA TABELLA INTESTAZIONEFATTURE
        sql = "UPDATE IntestazioneDDT SET Nome=@nome,Via=@via,N=@num,CAP=@cap,Citta=@citta,Stato=@stato,Piva=@piva,CF=@cf,Reg=@reg,Logo=@logo WHERE Fattura=" & IDfatture & ""
        Dim objCommand12 As New MySqlCommand(sql, objConnection)
        objCommand12.Parameters.AddWithValue("@nome", nome)
        objCommand12.Parameters.AddWithValue("@via", via)
        objCommand12.Parameters.AddWithValue("@num", num)
        objCommand12.Parameters.AddWithValue("@cap", cap)
        objCommand12.Parameters.AddWithValue("@citta", città)
        objCommand12.Parameters.AddWithValue("@stato", stato)
        objCommand12.Parameters.AddWithValue("@piva", piva)
        objCommand12.Parameters.AddWithValue("@cf", cf)
        objCommand12.Parameters.AddWithValue("@reg", reg)
        objCommand12.Parameters.AddWithValue("@logo", logo)
        Dim DataReader12 As MySqlDataAdapter
        DataReader12 = objCommand12.ExecuteScalar

        'controllo se il CLIENTE è presente nel database
        sql = "SELECT count(*) FROM Fornitori WHERE ID=" & If(ComboBox8.SelectedIndex < 0, 0, CLIENTE(ComboBox8.SelectedIndex)) & ""
        objCommand2 = New MySqlCommand(sql, objConnection)
        DataReader4 = objCommand2.ExecuteReader
        DataReader4.Read()
        Dim presente As Object = DataReader4.Item(0)
        DataReader4.Close()
        ' nome, via, num, cap, città, stato, piva and cf are overwritten here with client values.
        ' This is harmless only because the header update above has already bound their company
        ' values, so that update must stay first.
        If presente = 1 Then

            sql = "SELECT * FROM Fornitori WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""
            Dim objCommand3 As New MySqlCommand(sql, objConnection)
            Dim DataReader3 As MySqlDataReader
            DataReader3 = objCommand3.ExecuteReader
            DataReader3.Read()
            ' Fornitori columns are read by position (1, 3, 2, 8, 9, 10, 7, 17, 4, 31, 11), so a
            ' change to that table's column order changes what gets saved.
            ragsoc = DataReader3.Item(1).ToString
            cognome = DataReader3.Item(3).ToString
            nome = DataReader3.Item(2).ToString
            via = DataReader3.Item(8).ToString
            num = DataReader3.Item(9).ToString
            cap = DataReader3.Item(10).ToString
            città = DataReader3.Item(7).ToString
            piva = DataReader3.Item(17).ToString
            cf = DataReader3.Item(4).ToString
            prov = DataReader3.Item(31).ToString
            stato = DataReader3.Item(11).ToString
            DataReader3.Close()

            Dim rad As Object = ""
            ' The Intestazione column records "R" when RadioButton1 is checked and "CN" otherwise.
            If RadioButton1.Checked = True Then
                rad = "R"
            Else
                rad = "CN"
            End If
            sql = "UPDATE ClienteDDT SET RagSociale=@ragsoc,Cognome=@cognome,Nome=@nome,Via=@via,N=@num,CAP=@cap,Città=@citta,Piva=@piva,CF=@cf,Stato=@stato,Provincia=@prov,Intestazione=@rad WHERE Fattura=" & IDfatture

            Dim objCommand4 As New MySqlCommand(sql, objConnection)
            objCommand4.Parameters.AddWithValue("@ragsoc", ragsoc)
            objCommand4.Parameters.AddWithValue("@cognome", cognome)
            objCommand4.Parameters.AddWithValue("@nome", nome)
            objCommand4.Parameters.AddWithValue("@via", via)
            objCommand4.Parameters.AddWithValue("@num", num)
            objCommand4.Parameters.AddWithValue("@cap", cap)
            objCommand4.Parameters.AddWithValue("@citta", città)
            objCommand4.Parameters.AddWithValue("@piva", piva)
            objCommand4.Parameters.AddWithValue("@cf", cf)
            objCommand4.Parameters.AddWithValue("@stato", stato)
            objCommand4.Parameters.AddWithValue("@prov", prov)
            objCommand4.Parameters.AddWithValue("@rad", rad)
            Dim DataReader4s As MySqlDataAdapter
            DataReader4s = objCommand4.ExecuteScalar
        Else
            MsgBox("I Dati del Cliente sono stati rimossi dal DataBase!" & vbCr & "La fattura sarà emessa con i dati visualizzati.", MsgBoxStyle.Exclamation)
            ' The client values come from the text boxes as displayed, before the apostrophe
            ' doubling below, so the stored text is exactly what the user sees.
            ragsoc = TextBox20.Text
            cognome = TextBox19.Text
            nome = TextBox21.Text
            via = TextBox4.Text
            num = TextBox5.Text
            cap = TextBox7.Text
            città = TextBox3.Text
            piva = TextBox8.Text
            cf = TextBox9.Text
            stato = TextBox18.Text
            prov = TextBox22.Text

            ' The doubling changes only the controls' text. The UPDATE binds the variables copied
            ' above as parameters, so the saved values are unaffected.
            ComboBox1.Text = ComboBox1.Text.Replace("'", "''")
            TextBox8.Text = TextBox8.Text.Replace("'", "''")
            TextBox3.Text = TextBox3.Text.Replace("'", "''")
            TextBox4.Text = TextBox4.Text.Replace("'", "''")
            TextBox5.Text = TextBox5.Text.Replace("'", "''")
            TextBox6.Text = TextBox6.Text.Replace("'", "''")
            TextBox7.Text = TextBox7.Text.Replace("'", "''")
            TextBox9.Text = TextBox9.Text.Replace("'", "''")
            TextBox20.Text = TextBox20.Text.Replace("'", "''")
            TextBox19.Text = TextBox19.Text.Replace("'", "''")
            TextBox21.Text = TextBox21.Text.Replace("'", "''")
            TextBox22.Text = TextBox22.Text.Replace("'", "''")
            TextBox18.Text = TextBox18.Text.Replace("'", "''")

            Dim rad As Object = ""
            If RadioButton1.Checked = True Then
                rad = "R"
            Else
                rad = "CN"
            End If

            'UPDATE DELLA TABELLA CLIENTE (HO INSERITO UN COMANDO UPDATE PERCHé NEL FRATTEMPO POTREBBE ANCHE ESSERE SIAT RIMOSSO IL CLIENTE E ALLORA IO LI METTO NORMANLMENTE UNA VOLTA E POI STOP, DEL RESTO IL CONTENUTO DI QUESTA TABELLA NON VUOLE ESSERE EDITABILE)

            Dim objCommand4 As MySqlCommand
            Dim DataReader4e As MySqlDataAdapter

            sql = "UPDATE ClienteDDT SET RagSociale=@ragsoc,Cognome=@cognome,Nome=@nome,Via=@via,N=@num,CAP=@cap,Città=@citta,Piva=@piva,CF=@cf,Stato=@stato,Provincia=@prov,Intestazione=@rad WHERE Fattura=" & IDfatture

            objCommand4 = New MySqlCommand(sql, objConnection)
            objCommand4.Parameters.AddWithValue("@ragsoc", ragsoc)
            objCommand4.Parameters.AddWithValue("@cognome", cognome)
            objCommand4.Parameters.AddWithValue("@nome", nome)
            objCommand4.Parameters.AddWithValue("@via", via)
            objCommand4.Parameters.AddWithValue("@num", num)
            objCommand4.Parameters.AddWithValue("@cap", cap)
            objCommand4.Parameters.AddWithValue("@citta", città)
            objCommand4.Parameters.AddWithValue("@piva", piva)
            objCommand4.Parameters.AddWithValue("@cf", cf)
            objCommand4.Parameters.AddWithValue("@stato", stato)
            objCommand4.Parameters.AddWithValue("@prov", prov)
            objCommand4.Parameters.AddWithValue("@rad", rad)
            DataReader4e = objCommand4.ExecuteScalar

            ' Undoes the doubling: each original ' became '' and returns to ', so the controls
            ' show their earlier text again.
            ComboBox1.Text = ComboBox1.Text.Replace("''", "'")
            TextBox8.Text = TextBox8.Text.Replace("''", "'")
            TextBox3.Text = TextBox3.Text.Replace("''", "'")
            TextBox4.Text = TextBox4.Text.Replace("''", "'")
            TextBox5.Text = TextBox5.Text.Replace("''", "'")
            TextBox6.Text = TextBox6.Text.Replace("''", "'")
            TextBox7.Text = TextBox7.Text.Replace("''", "'")
            TextBox9.Text = TextBox9.Text.Replace("''", "'")
            TextBox20.Text = TextBox20.Text.Replace("''", "'")
            TextBox19.Text = TextBox19.Text.Replace("''", "'")
            TextBox21.Text = TextBox21.Text.Replace("''", "'")
            TextBox22.Text = TextBox22.Text.Replace("''", "'")
            TextBox18.Text = TextBox18.Text.Replace("''", "'")

        End If

        ' The lines are replaced wholesale: every ContenutoDDT row for this ID is deleted, and the
        ' grid is written back row by row below, so the grid must hold the complete set of lines.
        sql1 = "DELETE FROM ContenutoDDT WHERE Fattura=" & IDfatture & ""
        Dim objCommand55 As New MySqlCommand(sql1, objConnection)
        Dim DataReader55 As MySqlDataAdapter
        DataReader55 = objCommand55.ExecuteScalar

        For i = 0 To DataGridView1.RowCount - 1
            ' Cell mapping: 3 description, 0 unit, 1 quantity, 4 unit price, 6 rate text, 7
            ' discount, 2 code.
            textbox1 = DataGridView1.Rows(i).Cells(3).Value
            textbox10 = DataGridView1.Rows(i).Cells(0).Value
            textbox0 = DataGridView1.Rows(i).Cells(1).Value 'Qta
            textboxn = DataGridView1.Rows(i).Cells(2).Value
            mensile = DataGridView1.Rows(i).Cells(4).Value
            giornaliero = DataGridView1.Rows(i).Cells(6).Value
            sconto = DataGridView1.Rows(i).Cells(7).Value
            CODICE = DataGridView1.Rows(i).Cells(2).Value

            ' Rate text is mapped to a fraction: "4" gives 0.04, "10" gives 0.1, "20" gives 0.2
            ' and "Esente" gives 0. Any other text gives 0 as well.
            iva = 0
            If giornaliero = "4" Then iva = 0.04
            If giornaliero = "10" Then iva = 0.1
            If giornaliero = "20" Then iva = 0.2
            If giornaliero = "Esente" Then iva = 0

            SSQL3 = "INSERT INTO ContenutoDDT (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE) VALUES (" & IDfatture & ",@descrizione,@un,@quantita,@prezzo,@aliquota,@sconto,@codice)"
            Dim objCommand3 As New MySqlCommand(SSQL3, objConnection)
            ' If(x, "") sends an empty string wherever a cell value is Nothing.
            objCommand3.Parameters.AddWithValue("@descrizione", If(textbox1, ""))
            objCommand3.Parameters.AddWithValue("@un", If(textbox10, ""))
            objCommand3.Parameters.AddWithValue("@quantita", If(textbox0, ""))
            objCommand3.Parameters.AddWithValue("@prezzo", If(mensile, ""))
            ' CStr formats with the current culture, so 0.1 is sent as "0,1" where the decimal
            ' separator is a comma.
            objCommand3.Parameters.AddWithValue("@aliquota", CStr(iva))
            objCommand3.Parameters.AddWithValue("@sconto", If(sconto, ""))
            objCommand3.Parameters.AddWithValue("@codice", If(CODICE, ""))
            Dim DataReader3 As MySqlDataAdapter
            DataReader3 = objCommand3.ExecuteScalar
        Next

        'INSERIMENTO DEL LOG DELL'OPERAZIONE
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim nomeutente As String
        nomeutente = Principale.TextBox6.Text

        ' Both Data and Ora start from the same DataMySql date text. The time parts are not
        ' zero-padded, so 09:05:03 is written as "9:5:3".
        sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Principale.DataMySql(Now.Date, "D") & "','" & Principale.DataMySql(Now.Date, "D") & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second & "',@testo,@utente);"
        Dim objCommand5s As New MySqlCommand(sql, objConnection)
        ' The log text identifies the record by the number in ComboBox7 and the year in ComboBox1.
        objCommand5s.Parameters.AddWithValue("@testo", "Modificata la Fattura N°" & ComboBox7.Text & " del " & ComboBox1.Text)
        objCommand5s.Parameters.AddWithValue("@utente", nomeutente)
        Dim DataReader5s As MySqlDataAdapter
        DataReader5s = objCommand5s.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        DataReader4.Close()
' A successful run also falls through into this label. Err.Number is then 0, so only the
' connection close runs.
errorHandler:
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' On failure the user sees the error number, and one line is appended to Error.log in the
        ' startup folder with the date, the time, Err.Erl and Err.Description.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim _FilePath As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(_FilePath, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    Private Sub TextBox15_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        ' Any key that is not numeric and whose code is neither 8 nor 44 is swallowed by setting
        ' Handled; TextBox16 and TextBox17 apply the same rule.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox15_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        ' Clears the "0,00" placeholder on click so typing starts from an empty field; any other
        ' text is kept.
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
        If TextBox17.Text = "0,00" Then
            TextBox17.Text = ""
        End If
    End Sub

    Private Sub ComboBox1_KeyPress1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        ' Swallows every keystroke, so a year can only be chosen from the list.
        e.Handled = True
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' The "Selezionare" prompt text is ignored. For a real year, the months are rebuilt first,
        ' then the number combo is cleared and locked until a month is picked.
        If ComboBox1.Text <> "Selezionare" Then
            ComboBox9.Enabled = True
            riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            cancellafattura()
        End If
    End Sub

    ''' <summary>
    ''' Uses two queries over the same distinct-month subquery: the first counts the months, the
    ''' second reads them. The count decides how many Read calls the loop makes.
    ''' </summary>
    Private Sub riempimesi()
        On Error GoTo errorHandler
        Dim ObjCommand1, objCommand2 As MySqlCommand
        Dim DataReader1 As MySqlDataReader
        Dim conteggio As Integer
        Dim sql As String

        ObjCommand1 = New MySqlCommand

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ObjCommand1.Connection = objConnection

        ' Example: a year with DDT rows only in months 3 and 7 gives a count of 2, so the loop
        ' adds two items.
        sql = "SELECT count(*) FROM (SELECT DISTINCT Mese FROM DDT WHERE Anno=@anno) as T1"
        objCommand2 = New MySqlCommand(sql, objConnection)
        objCommand2.Parameters.AddWithValue("@anno", ComboBox1.Text)
        DataReader1 = objCommand2.ExecuteReader
        DataReader1.Read()
        conteggio = DataReader1.Item(0)
        DataReader1.Close()

        ComboBox9.Items.Clear()
        ' With no months for the year, the combo shows "Nessun DDT" and is disabled, overriding
        ' the Enabled = True set by the caller.
        If conteggio <> 0 Then
            sql = "SELECT Mese FROM (SELECT DISTINCT Mese FROM DDT WHERE Anno=@anno) as T1"
            Dim objCommand8 As New MySqlCommand(sql, objConnection)
            objCommand8.Parameters.AddWithValue("@anno", ComboBox1.Text)
            Dim DataReader8 As MySqlDataReader
            DataReader8 = objCommand8.ExecuteReader()

            For Z = 0 To conteggio - 1
                DataReader8.Read()
                ComboBox9.Items.Add(DataReader8.Item(0))
            Next
            DataReader8.Close()

            ComboBox9.Text = "Selezionare"
            ComboBox9.Enabled = True
        Else
            ComboBox9.Text = "Nessun DDT"
            ComboBox9.Enabled = False
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' Leaving here keeps a successful run from reaching the error handler.
        Exit Sub

errorHandler:
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        ' This handler logs to the application's base directory, while emettifattura uses
        ' Application.StartupPath.
        Dim _FilePath As String = AppDomain.CurrentDomain.BaseDirectory() & "\Error.log"
        File.AppendAllText(_FilePath, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

    End Sub
End Class
