' Saves the edits to an existing delivery document (DDT) from this form to MySQL, and filters
' keyboard input in some of the form's fields. emettifattura finds the document's ID from its
' number and year. It then writes, in this order, the document row, the company heading copied
' from DatiDDT, the customer row (taken from Fornitori or from the form fields), the product
' lines, a side row in Table02 and an Operazioni log entry. Only the product-line replacement runs
' inside a transaction, so the rows written before it stay written if a later step fails. Every
' step uses objConnection, which is opened at the start if it is closed and closed again at the
' error label that both success and failure reach.
Imports MySql.Data.MySqlClient

Partial Public Class zModDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Day written to DDT.Giorno; it is a field, so when TextBox1 is empty the day from the
    ''' previous call is saved again (0 before any call).
    ''' </summary>
    Private GIORNO As Integer
    ' Set by emettifattura: True only when the note was saved.
    Private Salvato As Boolean

    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox25 As System.Windows.Forms.TextBox
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TextBox24 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox26 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Saves the document chosen by ComboBox7 (number) and ComboBox1 (year). Each step depends on
    ''' FATTURA, the ID read first, so the ID lookup must stay ahead of every write.
    ''' </summary>
    Private Sub emettifattura()
        Dim ctr3 As Integer
        Dim ValoreIva As Double
        Dim SommaSconto As Double
        Dim cmd As MySqlCommand
        Dim objReader As MySqlDataReader
        Dim objAdapter As MySqlDataAdapter
        Dim cmd1 As MySqlCommand
        Dim objReader1 As MySqlDataReader
        Dim objAdapter1 As MySqlDataAdapter
        Dim cmd2 As MySqlCommand
        Dim objReader3 As MySqlDataReader
        Dim objAdapter3 As MySqlDataAdapter
        Dim cmd3 As MySqlCommand
        Dim cmd4 As MySqlCommand
        Dim cmd5 As MySqlCommand
        Dim cmd6 As MySqlCommand
        Dim strSQL, strinsert As String
        Dim DATAVALIDA As String = ""
        Dim RagSociale As String = ""
        Dim Cognome As String = ""
        Dim Via As String = ""
        Dim Nome As String = ""
        Dim CAP As String = ""
        Dim CITTA As String = ""
        Dim NUMERO As String = ""
        Dim PAESE As String = ""
        Dim PIVA As String = ""
        Dim CF As String = ""
        Dim REGIME As String = ""
        Dim PATHLOGO As String = ""
        Dim ANNO As String = ""
        Dim FATTURA As Integer
        Dim oggi As Date
        Dim GiornoOggi, Mese, Ora As Integer
        Dim REGIMEFISCALE As String
        Dim NOME1 As String = ""
        Dim PROVINCIA As String = ""
        Dim PRODOTTO As String
        Dim QUANTITA As String
        Dim PREZZO As String
        Dim SCONTO, UM As String
        Dim ALIQUOTAIVA As String
        Dim FATTE As String
        Dim CODICE As String
        Dim CliFornitore As Integer
        Dim intesta As String
        Dim transazione As MySqlTransaction = Nothing

        Salvato = False
        ' Any runtime error from here on jumps to GestioneErrore, which rolls back open line
        ' changes, closes the connection and logs the error. The method therefore never throws to
        ' its caller.
        On Error GoTo GestioneErrore

        cmd = New MySqlCommand
        ' The connection is shared, so it is opened only when closed; opening an already open
        ' connection would raise an error.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmd.Connection = objConnection

        oggi = Now.Date
        GiornoOggi = oggi.Day
        Mese = oggi.Month
        Ora = oggi.Year

        'Reperisce Record Fattura
        strSQL = "SELECT ID FROM DDT WHERE Numero=@Numero AND Anno=@Anno"
        cmd1 = New MySqlCommand(strSQL, objConnection)
        cmd1.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmd1.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objReader1 = cmd1.ExecuteReader
        objReader1.Read()
        ' Only the first matching row is read; its ID keys every later write (DDT,
        ' IntestazioneDDT, ClienteDDT, ContenutoDDT, Table02).
        FATTURA = objReader1(0)
        objReader1.Close()

        'GIORNO FATTURA

        If TextBox1.Text <> "" Then

            ' The text is converted implicitly to Integer, so non-numeric text raises a conversion
            ' error and goes to the handler before anything is written.
            GIORNO = TextBox1.Text

        End If

        'MODIFICA TABELLA FATTURA
        strSQL = "UPDATE DDT SET Numero=@Numero,Giorno=@Giorno,Mese=@Mese,Anno=@Anno,Pagamento=@Pagamento,ST=@ST,SIN=@SIN,SIM=@SIM WHERE ID=@ID"
        cmd = New MySqlCommand(strSQL, objConnection)
        cmd.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmd.Parameters.AddWithValue("@Giorno", GIORNO)
        ' Month is taken from ComboBox9 as text, not from a date control.
        cmd.Parameters.AddWithValue("@Mese", ComboBox9.Text)
        cmd.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        cmd.Parameters.AddWithValue("@Pagamento", ComboBox4.Text)
        ' Amounts are typed with a decimal comma (the KeyPress handlers accept only digits,
        ' backspace and comma), so "12,50" is sent as "12.50" for the database.
        cmd.Parameters.AddWithValue("@ST", TextBox15.Text.Replace(",", "."))
        cmd.Parameters.AddWithValue("@SIN", TextBox16.Text.Replace(",", "."))
        cmd.Parameters.AddWithValue("@SIM", TextBox17.Text.Replace(",", "."))
        cmd.Parameters.AddWithValue("@ID", FATTURA)
        objAdapter = cmd.ExecuteScalar()

        'Dati Azienda
        strSQL = "SELECT count(*) FROM DatiDDT"
        cmd6 = New MySqlCommand(strSQL, objConnection)
        objReader = cmd6.ExecuteReader
        objReader.Read()
        ' The count is stored in a String and compared with 1 through implicit conversion; the
        ' company data is read only when DatiDDT holds exactly one row.
        DATAVALIDA = objReader(0)
        objReader.Close()

        If DATAVALIDA = 1 Then

            strSQL = "SELECT * FROM DatiDDT"
            cmd2 = New MySqlCommand(strSQL, objConnection)
            objReader3 = cmd2.ExecuteReader
            objReader3.Read()
            ' Columns 1 to 10 are read by position, skipping column 0, so they depend on the
            ' DatiDDT column order.
            RagSociale = objReader3(1).ToString
            NUMERO = objReader3(2).ToString
            NOME1 = objReader3(3).ToString
            Via = objReader3(4).ToString
            Nome = objReader3(5).ToString
            CAP = objReader3(6).ToString
            CITTA = objReader3(7).ToString
            PIVA = objReader3(8).ToString
            CF = objReader3(9).ToString
            REGIME = objReader3(10).ToString

            objReader3.Close()

        End If

        ' The heading row of this document is always updated. When DatiDDT did not hold exactly
        ' one row, these variables keep their initial values and those are written.
        strSQL = "UPDATE IntestazioneDDT SET Nome=@Nome,Via=@Via,N=@N,CAP=@CAP,Citta=@Citta,Stato=@Stato,Piva=@Piva,CF=@CF,Reg=@Reg,Logo=@Logo WHERE Fattura=@Fattura"
        cmd4 = New MySqlCommand(strSQL, objConnection)
        cmd4.Parameters.AddWithValue("@Nome", RagSociale)
        cmd4.Parameters.AddWithValue("@Via", NUMERO)
        cmd4.Parameters.AddWithValue("@N", NOME1)
        cmd4.Parameters.AddWithValue("@CAP", Via)
        cmd4.Parameters.AddWithValue("@Citta", Nome)
        cmd4.Parameters.AddWithValue("@Stato", CAP)
        cmd4.Parameters.AddWithValue("@Piva", CITTA)
        cmd4.Parameters.AddWithValue("@CF", PIVA)
        cmd4.Parameters.AddWithValue("@Reg", CF)
        cmd4.Parameters.AddWithValue("@Logo", REGIME)
        cmd4.Parameters.AddWithValue("@Fattura", FATTURA)
        objAdapter1 = cmd4.ExecuteScalar()




        'CLIENTE DDT

        strSQL = "SELECT count(*) FROM Fornitori WHERE ID=@ID"

        cmd5 = New MySqlCommand(strSQL, objConnection)
        ' The ID comes from CLIENTE at ComboBox8's selected index; with no supplier chosen (the
        ' document's supplier is no longer in the list) it is 0, which matches no row.
        cmd5.Parameters.AddWithValue("@ID", If(ComboBox8.SelectedIndex < 0, 0, CLIENTE(ComboBox8.SelectedIndex)))


        objReader1 = cmd5.ExecuteReader
        objReader1.Read()
        CliFornitore = objReader1(0)
        objReader1.Close()

        ' Stored supplier data is used only when the ID matched exactly one Fornitori row and
        ' CheckBox2 is ticked. Otherwise the user is warned and the customer fields typed on the
        ' form are saved.
        If CliFornitore = 1 And CheckBox2.Checked = True Then

            'LEGGE TABELLE FORNITORI
            strSQL = "SELECT * FROM Fornitori WHERE ID=@ID"
            cmd = New MySqlCommand(strSQL, objConnection)
            ' A count of 1 means the ID was not the 0 used for no selection, so SelectedIndex is
            ' valid here.
            cmd.Parameters.AddWithValue("@ID", CLIENTE(ComboBox8.SelectedIndex))
            objReader = cmd.ExecuteReader
            objReader.Read()
            ' Fornitori columns are read by position and not in order (for example, Via is column
            ' 8 and Città column 7), so the ordinals must follow the table layout.
            RagSociale = objReader(1).ToString
            Cognome = objReader(2).ToString
            Nome = objReader(3).ToString
            Via = objReader(8).ToString
            NUMERO = objReader(9).ToString
            CAP = objReader(10).ToString
            CITTA = objReader(7).ToString
            PIVA = objReader(17).ToString
            CF = objReader(4).ToString
            PROVINCIA = objReader(31).ToString
            PAESE = objReader(11).ToString
            objReader.Close()

            intesta = ""
            ' Heading style saved in Intestazione: "R" when RadioButton1 is checked, otherwise
            ' "CN".
            If RadioButton1.Checked = True Then
                intesta = "R"
            Else
                intesta = "CN"
            End If
            'INVIO QUERY
            strSQL = "UPDATE ClienteDDT SET RagSociale=@RagSociale,Cognome=@Cognome,Nome=@Nome,Via=@Via,N=@N,CAP=@CAP,Città=@Citta,Piva=@Piva,CF=@CF,Stato=@Stato,Provincia=@Provincia,Intestazione=@Intestazione WHERE Fattura=@Fattura"
            cmd2 = New MySqlCommand(strSQL, objConnection)
            cmd2.Parameters.AddWithValue("@RagSociale", RagSociale)
            cmd2.Parameters.AddWithValue("@Cognome", Cognome)
            cmd2.Parameters.AddWithValue("@Nome", Nome)
            cmd2.Parameters.AddWithValue("@Via", Via)
            cmd2.Parameters.AddWithValue("@N", NUMERO)
            cmd2.Parameters.AddWithValue("@CAP", CAP)
            cmd2.Parameters.AddWithValue("@Citta", CITTA)
            cmd2.Parameters.AddWithValue("@Piva", PIVA)
            cmd2.Parameters.AddWithValue("@CF", CF)
            cmd2.Parameters.AddWithValue("@Stato", PAESE)
            cmd2.Parameters.AddWithValue("@Provincia", PROVINCIA)
            cmd2.Parameters.AddWithValue("@Intestazione", intesta)
            cmd2.Parameters.AddWithValue("@Fattura", FATTURA)
            objAdapter3 = cmd2.ExecuteScalar()

        Else
            MsgBox("IL DDT sarà emessa con i dati visualizzati.", MsgBoxStyle.Exclamation)
            ' Same column set as the Fornitori branch, filled from the visible text boxes so the
            ' saved customer matches the screen.
            RagSociale = TextBox20.Text
            Cognome = TextBox19.Text
            Nome = TextBox21.Text
            Via = TextBox4.Text
            NUMERO = TextBox5.Text
            CAP = TextBox7.Text
            CITTA = TextBox3.Text
            PIVA = TextBox8.Text
            CF = TextBox9.Text
            PROVINCIA = TextBox22.Text
            PAESE = TextBox18.Text

            intesta = ""
            If RadioButton1.Checked = True Then
                intesta = "R"
            Else
                intesta = "CN"
            End If
            strSQL = "UPDATE ClienteDDT SET RagSociale=@RagSociale,Cognome=@Cognome,Nome=@Nome,Via=@Via,N=@N,CAP=@CAP,Città=@Citta,Piva=@Piva,CF=@CF,Stato=@Stato,Provincia=@Provincia,Intestazione=@Intestazione WHERE Fattura=@Fattura"
            cmd2 = New MySqlCommand(strSQL, objConnection)
            cmd2.Parameters.AddWithValue("@RagSociale", RagSociale)
            cmd2.Parameters.AddWithValue("@Cognome", Cognome)
            cmd2.Parameters.AddWithValue("@Nome", Nome)
            cmd2.Parameters.AddWithValue("@Via", Via)
            cmd2.Parameters.AddWithValue("@N", NUMERO)
            cmd2.Parameters.AddWithValue("@CAP", CAP)
            cmd2.Parameters.AddWithValue("@Citta", CITTA)
            cmd2.Parameters.AddWithValue("@Piva", PIVA)
            cmd2.Parameters.AddWithValue("@CF", CF)
            cmd2.Parameters.AddWithValue("@Stato", PAESE)
            cmd2.Parameters.AddWithValue("@Provincia", PROVINCIA)
            cmd2.Parameters.AddWithValue("@Intestazione", intesta)
            cmd2.Parameters.AddWithValue("@Fattura", FATTURA)
            objAdapter3 = cmd2.ExecuteScalar()

        End If


        'Prodotti
        strSQL = "DELETE FROM ContenutoDDT WHERE Fattura=@Fattura"
        ' Lines are replaced, not merged: all of them are deleted, then the grid is reinserted. A
        ' transaction wraps this, so an exception partway rolls back and keeps the saved lines.
        transazione = objConnection.BeginTransaction()
        cmd = New MySqlCommand(strSQL, objConnection)
        cmd.Transaction = transazione
        cmd.Parameters.AddWithValue("@Fattura", FATTURA)
        objAdapter = cmd.ExecuteScalar()



        ' Each grid row becomes one ContenutoDDT row. A row whose quantity, price or discount cell
        ' is empty makes ToString fail, and the handler rolls the whole replacement back.
        For ctr As Integer = 0 To DataGridView1.RowCount - 1

            PRODOTTO = DataGridView1.Rows(ctr).Cells(3).Value
            CODICE = DataGridView1.Rows(ctr).Cells(0).Value
            ' Decimal commas become points, as for the document totals: "2,5" is stored as "2.5".
            QUANTITA = DataGridView1.Rows(ctr).Cells(1).Value.ToString().Replace(",", ".")
            UM = DataGridView1.Rows(ctr).Cells(2).Value
            PREZZO = DataGridView1.Rows(ctr).Cells(4).Value.ToString().Replace(",", ".")
            ALIQUOTAIVA = DataGridView1.Rows(ctr).Cells(6).Value
            SCONTO = DataGridView1.Rows(ctr).Cells(7).Value.ToString().Replace(",", ".")
            intesta = DataGridView1.Rows(ctr).Cells(2).Value


            ' The grid text maps to a rate: "4" gives 0.04, "10" gives 0.1, "20" gives 0.2,
            ' "Esente" gives 0. Any other text, such as the "0" of an exempt line, gives 0 too.
            ValoreIva = 0
            If ALIQUOTAIVA = "4" Then
                ValoreIva = 0.04
            End If

            If ALIQUOTAIVA = "10" Then
                ValoreIva = 0.1
            End If

            If ALIQUOTAIVA = "20" Then
                ValoreIva = 0.2
            End If
            If ALIQUOTAIVA = "Esente" Then
                ValoreIva = 0.00
            End If

            ' Assigning the Double to a String formats it with the current culture, which can give
            ' "0,04". The Replace turns it into "0.04", so the stored rate always has a decimal
            ' point.
            FATTE = ValoreIva
            FATTE = FATTE.Replace(",", ".")

            strSQL = "INSERT INTO ContenutoDDT (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE) VALUES (@Fattura,@Descrizione,@Un,@Quantita,@PrezzoUni,@AliquotaIVA,@Sconto,@Codice)"
            cmd1 = New MySqlCommand(strSQL, objConnection)
            cmd1.Transaction = transazione
            cmd1.Parameters.AddWithValue("@Fattura", FATTURA)
            cmd1.Parameters.AddWithValue("@Descrizione", PRODOTTO)
            cmd1.Parameters.AddWithValue("@Un", CODICE)
            cmd1.Parameters.AddWithValue("@Quantita", QUANTITA)
            cmd1.Parameters.AddWithValue("@PrezzoUni", PREZZO)
            cmd1.Parameters.AddWithValue("@AliquotaIVA", FATTE)
            cmd1.Parameters.AddWithValue("@Sconto", SCONTO)
            cmd1.Parameters.AddWithValue("@Codice", intesta)
            objAdapter1 = cmd1.ExecuteScalar()

        Next
        ' After Commit the variable is cleared so that an error in the later steps does not call
        ' Rollback on a transaction that is already committed.
        transazione.Commit()
        transazione = Nothing

        'Gestisce Laterale
        '1) Inizia controllando se esiste
        strSQL = "SELECT count(CampoA2) FROM Table02 WHERE CampoA1=@CampoA1"
        cmd4 = New MySqlCommand(strSQL, objConnection)
        cmd4.Parameters.AddWithValue("@CampoA1", CStr(FATTURA))
        objReader1 = cmd4.ExecuteReader
        objReader1.Read()
        ctr3 = objReader1(0)
        objReader1.Close()


        ' Both branches read the same five form values. The date is passed through
        ' Principale.DataMySql with "D" before it is stored in Data01.
        If ctr3 > 0 Then

            Dim lblNumero As String = TextBox23.Text
            Dim Enasarco As String = TextBox24.Text
            Dim Spese As String = TextBox25.Text
            Dim CodiceCliente As String = TextBox26.Text
            Dim DataDDT As Date = DateTimePicker1.Value.Date
            Dim DataDDTStampa As String = DataDDT.Month & "/" & DataDDT.Day & "/" & DataDDT.Year
            Dim DataDDTmysql As String = Principale.DataMySql(DataDDT, "D")

            'AGGIORNA
            strSQL = "UPDATE Table02 SET CampoA2=@CampoA2, CampoA3=@CampoA3, CampoA4=@CampoA4, CampoA5=@CampoA5, Data01=@Data01 WHERE CampoA1=@CampoA1"
            cmd5 = New MySqlCommand(strSQL, objConnection)
            cmd5.Parameters.AddWithValue("@CampoA2", lblNumero)
            cmd5.Parameters.AddWithValue("@CampoA3", CodiceCliente)
            cmd5.Parameters.AddWithValue("@CampoA4", Spese)
            cmd5.Parameters.AddWithValue("@CampoA5", Enasarco)
            cmd5.Parameters.AddWithValue("@Data01", DataDDTmysql)
            cmd5.Parameters.AddWithValue("@CampoA1", CStr(FATTURA))
            objReader3 = cmd5.ExecuteScalar
        Else
            Dim lblNumero As String = TextBox23.Text
            Dim Enasarco As String = TextBox24.Text
            Dim Spese As String = TextBox25.Text
            Dim CodiceCliente As String = TextBox26.Text
            Dim DataDDT As Date = DateTimePicker1.Value.Date
            Dim DataDDTStampa As String = DataDDT.Month & "/" & DataDDT.Day & "/" & DataDDT.Year
            Dim DataDDTmysql As String = Principale.DataMySql(DataDDT, "D")

            'AGGIUNGE
            strSQL = "INSERT INTO Table02 (CampoA1,CampoA2,CampoA3,CampoA4,CampoA5,Data01) VALUES (@CampoA1,@CampoA2,@CampoA3,@CampoA4,@CampoA5,@Data01)"
            cmd3 = New MySqlCommand(strSQL, objConnection)
            cmd3.Parameters.AddWithValue("@CampoA1", CStr(FATTURA))
            cmd3.Parameters.AddWithValue("@CampoA2", lblNumero)
            cmd3.Parameters.AddWithValue("@CampoA3", CodiceCliente)
            cmd3.Parameters.AddWithValue("@CampoA4", Spese)
            cmd3.Parameters.AddWithValue("@CampoA5", Enasarco)
            cmd3.Parameters.AddWithValue("@Data01", DataDDTmysql)
            objAdapter3 = cmd3.ExecuteScalar()
        End If

        'LOG
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        ' The user name logged is read from a text box on the Principale form.
        Dim Utente As String = Principale.TextBox6.Text

        strinsert = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,@Testo,@Utente);"
        cmd = New MySqlCommand(strinsert, objConnection)
        cmd.Parameters.AddWithValue("@Data", Principale.DataMySql(Now.Date, "D"))
        ' Ora joins the formatted date with unpadded hour, minute and second, so 9:05:03 is
        ' written as "9:5:3".
        cmd.Parameters.AddWithValue("@Ora", Principale.DataMySql(Now.Date, "D") & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second)
        cmd.Parameters.AddWithValue("@Testo", "Modificata la Fattura N°" & ComboBox7.Text & " del " & ComboBox1.Text)
        cmd.Parameters.AddWithValue("@Utente", Utente)
        objAdapter = cmd.ExecuteScalar()
        ' Reached only when every earlier statement succeeded, because any error skips straight to
        ' GestioneErrore.
        Salvato = True

        ' Closing here leaves the connection closed for the next call, which reopens it at the
        ' top. An error jumps here too: the lines' transaction is rolled back and closing the
        ' connection closes any open reader.
GestioneErrore:
        If transazione IsNot Nothing Then transazione.Rollback()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' Err.Number is nonzero only when execution arrived through On Error. After a normal run
        ' it is 0, so only the cleanup above runs.
        If Err.Number <> 0 Then

            MsgBox("Unexpected error" & Err.Number & " in Form " & Me.Name & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Errors are appended to Error.log in the application's startup folder, one line each,
            ' with the date as day/month/year, the error number, the form name and the
            ' description.
            Dim ERRO As String = Application.StartupPath & "\" & "Error.log"

            System.IO.File.AppendAllText(ERRO, System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name & " - Descrizione Tecnica: " & Err.Description & vbNewLine)

            Exit Sub

        End If

    End Sub

    ''' <summary>
    ''' Discards every key except digits, backspace (code 8) and comma (code 44), so the field holds
    ''' only digits and the decimal comma that the save later turns into a point.
    ''' </summary>
    Private Sub TextBox15_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress

        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then

            e.Handled = True

        End If
    End Sub

    ''' <summary>
    ''' Clears the "0,00" placeholder on click so the user can type a value without deleting it
    ''' first. Any other text is left as it is.
    ''' </summary>
    Private Sub TextBox15_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick

        If TextBox15.Text = "0,00" Then
            TextBox15.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Same key filter as TextBox15.
    ''' </summary>
    Private Sub TextBox16_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress

        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then

            e.Handled = True

        End If

    End Sub

    ''' <summary>
    ''' Same placeholder clearing as TextBox15.
    ''' </summary>
    Private Sub TextBox16_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick

        If TextBox16.Text = "0,00" Then
            TextBox16.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Same key filter as TextBox15.
    ''' </summary>
    Private Sub TextBox17_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress

        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then

            e.Handled = True

        End If

    End Sub

    ''' <summary>
    ''' Same placeholder clearing as TextBox15.
    ''' </summary>
    Private Sub TextBox17_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick

        If TextBox17.Text = "0,00" Then
            TextBox17.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Marks every key press as handled, so the year cannot be typed and is changed by picking from
    ''' the list.
    ''' </summary>
    Private Sub ComboBox1_KeyPress1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress

        e.Handled = True

    End Sub

    ''' <summary>
    ''' Choosing a real year (anything but "Selezionare") enables the month box and calls
    ''' riempimesi. It then disables and empties the number box and calls cancellafattura, so a
    ''' document number from the old year cannot remain selected.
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
