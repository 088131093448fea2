' Edits a DDT already stored in MySQL: the user picks year and number, builds lines in
' DataGridView1 from the line input fields, and saves header, customer data and lines back to the
' database. Each line goes from the input boxes through inserisciriga into DataGridView1, then
' aggiornatotali adds it to the VAT breakdown in DataGridView2 and the totals in DataGridView3.
' The keypress, text and selection handlers filter input and switch Button5 (add line) and Button6
' (save) on and off. emettifattura rewrites every DDT table by the document's ID and sets
' DDTSalvato for Button6_Click. ARTIVA is shared by inserisciriga, controlloartiva and the
' ComboBox3 handler to decide whether ComboBox6, TextBox13, Label17 and Label18 stay visible.
Imports MySql.Data.MySqlClient

Partial Public Class zVisualDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set False when emettifattura starts and True only after the line transaction commits;
    ''' Button6_Click reads it to decide whether to confirm the save.
    ''' </summary>
    Private DDTSalvato As Boolean

    ''' <summary>
    ''' Untyped flag: 1 once an exempt line ("Esente", stored as 0 in column 6) is seen, 0
    ''' otherwise. ComboBox3_SelectedIndexChanged hides the exemption controls only while it is 0,
    ''' and nothing in this class resets it when the grid is cleared.
    ''' </summary>
    Dim ARTIVA

    ''' <summary>
    ''' Empties the line input fields (quantity, description, unit price, discount, unit, VAT);
    ''' ComboBox5, the article code, keeps its value.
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
    ''' The first line whose VAT column holds "0" sets ARTIVA to 1, shows the exemption controls
    ''' with ComboBox6 locked, and stops the scan. If no line matches, every pass resets to 0 with
    ''' the controls hidden, so the last pass decides. An empty grid leaves ARTIVA and the controls
    ''' as they were.
    ''' </summary>
    Private Sub controlloartiva()
        'controllo se uno degli Articoli inseriti nella Griglia non ha un'Aliquota artiva
        For a As Integer = 0 To DataGridView1.RowCount - 1
            If DataGridView1.Rows(a).Cells(6).Value = "0" Then
                ARTIVA = 1
                ComboBox6.Enabled = False
                ComboBox6.Visible = True
                TextBox13.Visible = True
                Label17.Visible = True
                Label18.Visible = True
                Exit Sub
            Else
                ARTIVA = 0
                ComboBox6.Enabled = True
                ComboBox6.Visible = False
                TextBox13.Visible = False
                Label17.Visible = False
                Label18.Visible = False

            End If
        Next
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        ' Confirmation is asked because cancellafattura clears the customer fields and totals too,
        ' not just the lines.
        Dim RISP = MsgBox("Cancellare tutte le righe del DDT?", MsgBoxStyle.YesNo)
        If RISP = MsgBoxResult.Yes Then
            cancellafattura()
        End If
    End Sub

    ''' <summary>
    ''' Resets the whole document on screen: lines, VAT breakdown, totals, TextBox23 and the
    ''' customer fields. DataGridView2 needs at least four rows (Esente, 4, 10, 20) and
    ''' DataGridView3 one, or the error path runs.
    ''' </summary>
    Private Sub cancellafattura()
        On Error GoTo Err_Form
        DataGridView1.Rows.Clear()

        For i As Integer = 0 To 3
            DataGridView2.Rows(i).Cells(0).Value = "0,00"
            DataGridView2.Rows(i).Cells(2).Value = "0,00"
            DataGridView2.Rows(i).Cells(3).Value = "0,00"

        Next

        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"

        TextBox23.Text = ""

        cancelladaticliente()

' The label is reached both by falling through and by an error; Err.Number is 0 on the normal
' path, so the message and log run only after a real error. The log line holds date, time, error
' number, Err.Erl and description, appended to Error.log in the application folder.
Err_Form:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim Err_report As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(Err_report, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & _
             " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Clears the fields emettifattura falls back on when the supplier is gone (name, street,
    ''' number, CAP, city, Piva, CF); TextBox18 and TextBox22 keep their text.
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
        ' Swallowing every key limits the payment combo to its list items, so typed text never
        ' reaches ComboBox4.Text.
        e.Handled = True
    End Sub


    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' Button6 is enabled only when Button3 and Button5 are both enabled already.
        If Button3.Enabled = True And Button5.Enabled = True Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The dialog's result is not used here.
        PrintDialog1 = New PrintDialog
        PrintDialog1.ShowDialog()
    End Sub

    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo Err_Testo
        ' Opened only when closed, so the handler works whether or not the connection was left
        ' open.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim SQLArt As String
        Dim STRINGA As String = ComboBox5.Text



        ' Looks up the article by internal code: column 1 fills the description and column 5 the
        ' unit price. With no matching row, Read returns False and reading column 1 raises an
        ' error that goes to Err_Testo. Writing TextBox11 and TextBox12 fires
        ' TextBox10_TextChanged, which rechecks Button5.
        SQLArt = "SELECT * FROM Materiale WHERE CodInterno=@CodInterno"
        Dim CmdArt As MySqlCommand
        CmdArt = New MySqlCommand(SQLArt, objConnection)
        CmdArt.Parameters.AddWithValue("@CodInterno", STRINGA)
        Dim ReaderArt As MySqlDataReader
        ReaderArt = CmdArt.ExecuteReader()
        ReaderArt.Read()
        TextBox11.Text = (ReaderArt(1)).ToString
        TextBox12.Text = (ReaderArt(5)).ToString
        ReaderArt.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
Err_Testo:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim Err_report As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(Err_report, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & _
             " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' emettifattura handles its own errors, so this message appears only when it completed the
    ''' save.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        emettifattura()
        If DDTSalvato Then MsgBox("DDT modificato")
    End Sub

    ''' <summary>
    ''' Order of steps: find the note's ID by number and year, update the DDT header, copy the
    ''' company data into IntestazioneDDT, write the supplier data into ClienteDDT, rebuild every
    ''' line in ContenutoDDT, then log the change. Only the rebuild of ContenutoDDT runs in a
    ''' transaction; the other statements commit on their own. An error jumps to Err_Testo, which
    ''' rolls back the line rebuild, while the earlier steps stay in the database.
    ''' </summary>
    Private Sub emettifattura()
        'MODIFICA AL DATABASE IL DDT
        On Error GoTo Err_Testo
        ' Reset first so that any early failure leaves it False and Button6_Click shows no
        ' confirmation.
        DDTSalvato = False


        Dim SQL As String
        Dim CMD As MySqlCommand
        Dim REGADP As MySqlDataAdapter
        Dim RESULT As Object
        Dim IDF As Integer
        Dim DataDDT As Date = Now.Date
        Dim DAY As Integer = DataDDT.Day
        Dim MON As Integer = DataDDT.Month
        Dim YE As Integer = DataDDT.Year
        Dim IDCMD As New MySqlCommand
        Dim READER As MySqlDataReader
        Dim TRANS As MySqlTransaction = Nothing

        ' Opened without a state check: the connection must be closed on entry, since opening an
        ' open connection raises an error that jumps to Err_Testo.
        objConnection.Open()
        IDCMD.Connection = objConnection
        Dim SQLCMD As MySqlCommand
        Dim Registro As MySqlDataAdapter

        'ESTRAGGO L'ID
        SQL = "SELECT ID FROM DDT WHERE Numero=@Numero AND Anno=@Anno"
        ' Number and year identify the DDT and the first matching ID is used; with no match,
        ' READER1(0) raises an error before anything is written.
        Dim CMD1 As New MySqlCommand(SQL, objConnection)
        CMD1.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        CMD1.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim READER1 As MySqlDataReader
        READER1 = CMD1.ExecuteReader()
        READER1.Read()
        IDF = CInt(READER1(0))
        READER1.Close()


        'INSERISCO LA INTESTAZIONE DDT
        SQL = "UPDATE DDT SET Numero=@Numero,Giorno=@Giorno,Mese=@Mese,Anno=@Anno,Pagamento=@Pagamento,ST=@ST,SIN=@SIN,SIM=@SIM WHERE ID=@ID"
        Dim CMD2 As New MySqlCommand(SQL, objConnection)
        CMD2.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        ' The month is taken from ComboBox9 and the year from ComboBox1, not from the current
        ' date.
        CMD2.Parameters.AddWithValue("@Giorno", CStr(GIORNO))
        CMD2.Parameters.AddWithValue("@Mese", ComboBox9.Text)
        CMD2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        CMD2.Parameters.AddWithValue("@Pagamento", ComboBox4.Text)
        CMD2.Parameters.AddWithValue("@ST", TextBox15.Text)
        CMD2.Parameters.AddWithValue("@SIN", TextBox16.Text)
        CMD2.Parameters.AddWithValue("@SIM", TextBox17.Text)
        CMD2.Parameters.AddWithValue("@ID", IDF)
        ' Run through ExecuteScalar for its effect only; the returned value is never read, here or
        ' in the later statements.
        Dim REGADP1 As MySqlDataAdapter = CMD2.ExecuteScalar


        'DATA PER L'INTESTAZIONE DEL DDT
        Dim RESULT1 As String
        Dim ADDR As String
        Dim NUM As String
        Dim CITY As String
        Dim CAP As String
        Dim REGSOC As String
        Dim PIVA As String
        Dim CF As String
        Dim REG As String
        Dim LOGO As String

        ' Only the first DatiDDT row is read, and columns 1 to 10 are taken by position, so a
        ' change in the table's column order would shift the values copied.
        SQL = "SELECT * FROM DatiDDT"
        Dim CMD4 As New MySqlCommand(SQL, objConnection)
        Dim READER2 As MySqlDataReader
        READER2 = CMD4.ExecuteReader()
        READER2.Read()
        RESULT1 = (READER2(1)).ToString
        ADDR = (READER2(2)).ToString
        NUM = (READER2(3)).ToString
        CAP = (READER2(4)).ToString
        CITY = (READER2(5)).ToString
        REGSOC = (READER2(6)).ToString
        PIVA = (READER2(7)).ToString
        CF = (READER2(8)).ToString
        REG = (READER2(9)).ToString
        LOGO = (READER2(10)).ToString

        READER2.Close()

        SQL = "UPDATE IntestazioneDDT SET Nome=@Nome,Via=@Via,N=@N,CAP=@CAP,Citta=@Citta,Stato=@Stato,Piva=@Piva,CF=@CF,Reg=@Reg,Logo=@Logo WHERE Fattura=@Fattura"
        Dim CMD5 As New MySqlCommand(SQL, objConnection)
        CMD5.Parameters.AddWithValue("@Nome", RESULT1)
        CMD5.Parameters.AddWithValue("@Via", ADDR)
        CMD5.Parameters.AddWithValue("@N", NUM)
        CMD5.Parameters.AddWithValue("@CAP", CAP)
        CMD5.Parameters.AddWithValue("@Citta", CITY)
        ' The DatiDDT column 6 value is what lands in Stato.
        CMD5.Parameters.AddWithValue("@Stato", REGSOC)
        CMD5.Parameters.AddWithValue("@Piva", PIVA)
        CMD5.Parameters.AddWithValue("@CF", CF)
        CMD5.Parameters.AddWithValue("@Reg", REG)
        CMD5.Parameters.AddWithValue("@Logo", LOGO)
        CMD5.Parameters.AddWithValue("@Fattura", IDF)
        Dim REGADP2 As MySqlDataAdapter = CMD5.ExecuteScalar

        'IMMISSIONE DATI CLIENTE E DESTINATARIO
        Dim READER3 As MySqlDataReader
        ' The count tells whether the supplier still exists. CLIENTE is indexed by
        ' ComboBox8.SelectedIndex, so its entries must line up with the ComboBox8 items.
        SQL = "SELECT count(*) FROM Fornitori WHERE ID=@ID"
        Dim CMD10 As New MySqlCommand(SQL, objConnection)
        CMD10.Parameters.AddWithValue("@ID", CStr(CLIENTE(ComboBox8.SelectedIndex)))
        READER3 = CMD10.ExecuteReader()
        READER3.Read()
        Dim CONTA As Object = READER3(0)
        READER3.Close()

        ' Compared against exactly 1: a count of 0, or any other value, takes the Else branch and
        ' stores the form's fields.
        If CONTA = 1 Then
            'SELEZIONO I DATI DEL CLIENTE E DEL DESTINATARIO SE IL CLIENTE RISULTA REGISTRATO NELLA TABELLA
            SQL = "SELECT * FROM Fornitori WHERE ID=@ID"
            Dim CMD6 As New MySqlCommand(SQL, objConnection)
            CMD6.Parameters.AddWithValue("@ID", CStr(CLIENTE(ComboBox8.SelectedIndex)))
            Dim READER4 As MySqlDataReader
            READER4 = CMD6.ExecuteReader()

            'ESTRAPOLO I DATI DAL DATABASE
            Dim PROV
            READER4.Read()
            ' Fornitori columns are read by position (3 name, 8 street, 9 number, 10 CAP, 7 city,
            ' 17 Piva, 4 CF, 31 province, 11 Stato); a change in column order would store wrong
            ' data without raising an error.
            RESULT1 = (READER4(3)).ToString
            ADDR = (READER4(8)).ToString
            NUM = (READER4(9)).ToString
            CAP = (READER4(10)).ToString
            CITY = (READER4(7)).ToString
            PIVA = (READER4(17)).ToString
            CF = (READER4(4)).ToString
            PROV = (READER4(31)).ToString
            REGSOC = (READER4(11)).ToString

            READER4.Close()

            Dim INT As Object = ""
            ' RadioButton1 checked stores "R" in Intestazione; otherwise "CN". The Else branch
            ' uses the same rule.
            If RadioButton1.Checked = True Then INT = "R" Else INT = "CN"

            'inserisco i dati del cliente all'interno della tabella
            SQL = "UPDATE ClienteDDT SET Nome=@Nome,Via=@Via,N=@N,CAP=@CAP,Città=@Citta,Piva=@Piva,CF=@CF,Stato=@Stato,Prov=@Prov,Intestazione=@Intestazione WHERE Fattura=@Fattura"
            Dim CMD9 As New MySqlCommand(SQL, objConnection)
            CMD9.Parameters.AddWithValue("@Nome", RESULT1)
            CMD9.Parameters.AddWithValue("@Via", ADDR)
            CMD9.Parameters.AddWithValue("@N", NUM)
            CMD9.Parameters.AddWithValue("@CAP", CAP)
            CMD9.Parameters.AddWithValue("@Citta", CITY)
            CMD9.Parameters.AddWithValue("@Piva", PIVA)
            CMD9.Parameters.AddWithValue("@CF", CF)
            CMD9.Parameters.AddWithValue("@Stato", REGSOC)
            CMD9.Parameters.AddWithValue("@Prov", PROV)
            CMD9.Parameters.AddWithValue("@Intestazione", INT)
            CMD9.Parameters.AddWithValue("@Fattura", IDF)
            Dim REGADP4 As MySqlDataAdapter = CMD9.ExecuteScalar
        Else
            'in caso i dati del cliente siano stati rimossi devo rimpiazzarli con quelli del form
            MsgBox("I Dati del Cliente sono stati rimossi dal DataBase!" + Chr(13) + "La fattura sarà emessa con i dati visualizzati.", MsgBoxStyle.Exclamation)

            Dim INT As Object = ""
            If RadioButton1.Checked = True Then INT = "R" Else INT = "CN"
            SQL = "UPDATE ClienteDDT SET Nome=@Nome,Via=@Via,N=@N,CAP=@CAP,Città=@Citta,Piva=@Piva,CF=@CF,Stato=@Stato,Prov=@Prov,Intestazione=@Intestazione WHERE Fattura=@Fattura"
            Dim CMD9 As New MySqlCommand(SQL, objConnection)
            CMD9.Parameters.AddWithValue("@Nome", ComboBox8.Text)
            CMD9.Parameters.AddWithValue("@Via", TextBox8.Text)
            CMD9.Parameters.AddWithValue("@N", TextBox3.Text)
            CMD9.Parameters.AddWithValue("@CAP", TextBox4.Text)
            CMD9.Parameters.AddWithValue("@Citta", TextBox5.Text)
            CMD9.Parameters.AddWithValue("@Piva", TextBox7.Text)
            CMD9.Parameters.AddWithValue("@CF", TextBox9.Text)
            ' Stato and Prov come from TextBox18 and TextBox22, which cancelladaticliente leaves
            ' untouched.
            CMD9.Parameters.AddWithValue("@Stato", TextBox18.Text)
            CMD9.Parameters.AddWithValue("@Prov", TextBox22.Text)
            CMD9.Parameters.AddWithValue("@Intestazione", INT)
            CMD9.Parameters.AddWithValue("@Fattura", IDF)
            Dim REGADP4 As MySqlDataAdapter = CMD9.ExecuteScalar

        End If

        'CANCELLO IL CONTENUTO DEL DDT X INSERITLO NUOVAMENTE
        TRANS = objConnection.BeginTransaction()
        SQL = "DELETE FROM ContenutoDDT WHERE Fattura=@Fattura"
        Dim CMDD As New MySqlCommand(SQL, objConnection)
        CMDD.Transaction = TRANS
        CMDD.Parameters.AddWithValue("@Fattura", IDF)
        Dim REGADP5 As MySqlDataAdapter = CMDD.ExecuteScalar

        'ASSEGNO LA DESCRIZIONE E LA QUANTTITA' ALLA GRIGLIA DEL VIEW
        Dim DESC As String
        Dim QUANT As String
        Dim PRZ As String
        Dim UN As String
        Dim ALIQUOTA As String
        Dim ALIQUOTAORD As String
        Dim ALIQUOTE As Double
        Dim SCONTO As String


        Dim REGADP9 As MySqlDataAdapter
        ' Only the input columns are stored; the computed amount (column 5) and total with VAT
        ' (column 8) are not written.
        For j As Integer = 0 To DataGridView1.RowCount - 1
            DESC = CStr(DataGridView1.Rows(j).Cells(3).Value)
            UN = CStr(DataGridView1.Rows(j).Cells(0).Value)
            QUANT = CStr(DataGridView1.Rows(j).Cells(1).Value)
            PRZ = CStr(DataGridView1.Rows(j).Cells(2).Value)
            ALIQUOTA = CStr(DataGridView1.Rows(j).Cells(4).Value)
            ALIQUOTAORD = CStr(DataGridView1.Rows(j).Cells(6).Value)
            SCONTO = CStr(DataGridView1.Rows(j).Cells(7).Value)

            'DETERMINO L'IVA OGNI QUALVOLTA CALCOLO IL COSTO
            ALIQUOTE = 0
            If ALIQUOTAORD = "4" Then ALIQUOTE = 0.04
            If ALIQUOTAORD = "10" Then ALIQUOTE = 0.1
            If ALIQUOTAORD = "20" Then ALIQUOTE = 0.2
            If ALIQUOTAORD = "Esente" Then ALIQUOTE = 0

            'MODIFICA PER il problema dell'arrotondamento
            SQL = "INSERT INTO ContenutoDDT (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE) VALUES (@Fattura,@Descrizione,@Un,@Quantita,@PrezzoUni,@AliquotaIVA,@Sconto,@CODICE)"
            Dim CMD8 As New MySqlCommand(SQL, objConnection)
            CMD8.Transaction = TRANS
            CMD8.Parameters.AddWithValue("@Fattura", IDF)
            CMD8.Parameters.AddWithValue("@Descrizione", DESC)
            CMD8.Parameters.AddWithValue("@Un", UN)
            CMD8.Parameters.AddWithValue("@Quantita", QUANT)
            ' PrezzoUni receives column 4, the unit price held in ALIQUOTA, and CODICE receives
            ' column 2, the article code held in PRZ; the variable names don't follow the columns
            ' they carry.
            CMD8.Parameters.AddWithValue("@PrezzoUni", ALIQUOTA)
            ' CStr formats with the current culture, so 0.04 is sent as "0,04" under a
            ' comma-decimal culture.
            CMD8.Parameters.AddWithValue("@AliquotaIVA", CStr(ALIQUOTE))
            CMD8.Parameters.AddWithValue("@Sconto", SCONTO)
            CMD8.Parameters.AddWithValue("@CODICE", PRZ)
            REGADP9 = CMD8.ExecuteScalar
        Next
        TRANS.Commit()
        ' Cleared right after the commit so an error in the log step does not call Rollback on a
        ' committed transaction.
        TRANS = Nothing
        ' Set before the log entry, so a failure while logging still leaves it True and
        ' Button6_Click reports the save.
        DDTSalvato = True


        'SCRITTURA OPERAZIONE DI MODIFICA
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        ' The user recorded with the operation is the text of Principale's TextBox6.
        Dim BRAC As String = Principale.TextBox6.Text
        SQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,@Testo,@Utente);"
        SQLCMD = New MySqlCommand(SQL, objConnection)
        SQLCMD.Parameters.AddWithValue("@Data", Principale.DataMySql(Now.Date, "D"))
        ' Time parts are joined without padding after the date from Principale.DataMySql, so
        ' 09:05:07 is sent as "9:5:7".
        SQLCMD.Parameters.AddWithValue("@Ora", Principale.DataMySql(Now.Date, "D") + " " + CStr(Now.Hour) + ":" + CStr(Now.Minute) + ":" + CStr(Now.Second))
        SQLCMD.Parameters.AddWithValue("@Testo", "Modificata la Fattura N°" + ComboBox7.Text + " del " + ComboBox1.Text)
        SQLCMD.Parameters.AddWithValue("@Utente", BRAC)
        Registro = SQLCMD.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
Err_Testo:
        If Err.Number <> 0 Then
            ' TRANS is non-Nothing only between BeginTransaction and Commit, so rollback happens
            ' only for errors during the line rebuild.
            If TRANS IsNot Nothing Then TRANS.Rollback()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim Err_report As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(Err_report, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & _
             " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub


    Private Sub TextBox15_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        ' Keeps only digits, backspace (8) and comma (44) for the ST field; TextBox16 and
        ' TextBox17 apply the same rule.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox15_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        ' Clicking clears only the "0,00" placeholder so the user can type over it; any other text
        ' is kept.
        If TextBox15.Text = "0,00" Then TextBox15.Text = ""
    End Sub

    Private Sub TextBox16_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox16_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        If TextBox16.Text = "0,00" Then TextBox16.Text = ""
    End Sub

    Private Sub TextBox17_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox17_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        If TextBox17.Text = "0,00" Then TextBox17.Text = ""
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' "Selezionare" is the prompt item and is ignored. A real year enables month choice
        ' through riempimesi, clears and locks the number, and wipes the DDT on screen, so number
        ' and lines must be chosen again.
        If ComboBox1.Text <> "Selezionare" Then
            ComboBox9.Enabled = True
            riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            cancellafattura()
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Opens the ModCliente default instance without waiting for it to close.
        ModCliente.Show()
    End Sub

    ''' <summary>
    ''' Digits, backspace (8) and comma (44) only, for quantity, price and discount.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress, TextBox12.KeyPress, TextBox14.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox10_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        ' More than one comma leaves UBound above 1: "1,5" splits into two parts (UBound 1) and
        ' passes, "1,5,2" into three (UBound 2) and is cleared. An empty quantity stays empty,
        ' unlike price and discount.
        If UBound(Split(TextBox10.Text, ",")) > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
        End If
    End Sub

    Private Sub TextBox12_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        ' An empty box becomes "0,00" first so later CDbl calls and the add-line check see a
        ' number.
        If TextBox12.Text = "" Then TextBox12.Text = "0,00"
        If UBound(Split(TextBox12.Text, ",")) > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    Private Sub TextBox14_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        If TextBox14.Text = "" Then TextBox14.Text = "0,00"
        If UBound(Split(TextBox14.Text, ",")) > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    Private Sub TextBox12_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = "0,00" Then TextBox12.Text = ""
    End Sub

    Private Sub TextBox14_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then TextBox14.Text = ""
    End Sub

    ''' <summary>
    ''' Button5 adds the line only when every line field is filled and the discount does not exceed
    ''' price × quantity.
    ''' </summary>
    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged, TextBox11.TextChanged, TextBox12.TextChanged, TextBox14.TextChanged
        ' Resume Next means a text CDbl can't parse, such as an empty box, leaves the variable at
        ' 0 and the check goes on. With a comma-decimal culture, quantity "4", price "2,50" and
        ' discount "10,00" give Importo 10 and prezzototale 10, so 10 <= 10 enables Button5;
        ' discount "10,01" disables it. ComboBox2 is tested, but changing it doesn't fire this
        ' handler.
        On Error Resume Next
        Dim prezzototale As Double
        Dim Importo As Double
        prezzototale = CDbl(TextBox14.Text) * 1
        Importo = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And _
            ComboBox3.Text <> "" And prezzototale <= Importo Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        ' Repeats the Button5 rule of TextBox10_TextChanged so it is rechecked when the VAT choice
        ' changes.
        On Error Resume Next
        Dim prezzototale As Double
        Dim prezzoriga As Double
        prezzototale = CDbl(TextBox14.Text)
        prezzoriga = CDbl(TextBox12.Text) * CDbl(TextBox10.Text)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And _
            ComboBox3.Text <> "" And prezzototale <= prezzoriga Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' "Esente" shows the exemption controls; another rate hides them only when ARTIVA is 0, so
        ' they stay visible while the grid holds an exempt line.
        If ComboBox3.Text = "Esente" Then
            ComboBox6.Visible = True
            TextBox13.Visible = True
            Label17.Visible = True
            Label18.Visible = True
        ElseIf ARTIVA = 0 Then
            ComboBox6.Visible = False
            TextBox13.Visible = False
            Label17.Visible = False
            Label18.Visible = False
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Button6 becomes enabled when Button3 is enabled and a payment is chosen.
        If Button3.Enabled = True And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        ' Counting rows first lets the totals change only when inserisciriga kept its new row; on
        ' error it removes the row and the count stays the same.
        Dim righe As Integer = DataGridView1.Rows.Count
        inserisciriga()
        If DataGridView1.Rows.Count > righe Then aggiornatotali()
    End Sub

    ''' <summary>
    ''' Adds the last line of DataGridView1 to its VAT row of DataGridView2 (Esente, 4, 10, 20) and
    ''' to the totals of DataGridView3.
    ''' </summary>
    Private Sub aggiornatotali()
        On Error GoTo ErrorHandler
        ' Any VAT text other than 4, 10 or 20, "Esente" included, goes to row 0. ComboBox3 still
        ' holds the value inserisciriga used, since nothing runs between the two calls.
        Dim tasso As Integer = 0
        Select Case ComboBox3.Text
            Case "4"
                tasso = 1
            Case "10"
                tasso = 2
            Case "20"
                tasso = 3
        End Select
        With DataGridView1.Rows(DataGridView1.Rows.Count - 1)
            ' Cells are late-bound Objects, so the "0,00" strings convert to numbers in the
            ' addition. Example: quantity 3, price 12,00, discount 10, VAT 10 give amount 36 and
            ' total 28.6; row 2 gains 36 in column 0, 10 in column 2 and 28.6 in column 3, and
            ' DataGridView3 gains 10 and 28.6.
            DataGridView2.Rows(tasso).Cells(0).Value = (DataGridView2.Rows(tasso).Cells(0).Value + .Cells(5).Value) * 1
            DataGridView2.Rows(tasso).Cells(2).Value = DataGridView2.Rows(tasso).Cells(2).Value + .Cells(7).Value * 1
            DataGridView2.Rows(tasso).Cells(3).Value = (DataGridView2.Rows(tasso).Cells(3).Value + .Cells(8).Value) * 1
            DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + .Cells(7).Value * 1
            DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + .Cells(8).Value * 1
        End With
        ' Exit Sub keeps the normal path out of ErrorHandler.
        Exit Sub
ErrorHandler:
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString() & "/" & Date.Now.Month.ToString() & "/" & Date.Now.Year.ToString() & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
    End Sub

    ''' <summary>
    ''' Appends the line typed in the line fields: 0 unit, 1 quantity, 2 code, 3 description, 4 unit
    ''' price, 5 amount, 6 VAT, 7 discount, 8 total with VAT.
    ''' </summary>
    Private Sub inserisciriga()
        On Error GoTo ErrorHandler
        Dim aggiunta As Boolean = False
        ' aggiunta turns True only after Rows.Add succeeds, so the handler removes a row only when
        ' one was added.
        DataGridView1.Rows.Add(1)
        aggiunta = True
        Dim virgola As String
        With DataGridView1.Rows(DataGridView1.Rows.Count - 1)
            ' Exactly one comma keeps the price text as typed; otherwise ",00" is appended, so
            ' "12" becomes "12,00" while "12,5" stays.
            If UBound(Split(TextBox12.Text, ",")) = 1 Then virgola = "" Else virgola = ",00"
            .Cells(0).Value = ComboBox2.Text
            .Cells(1).Value = TextBox10.Text
            .Cells(2).Value = ComboBox5.Text
            .Cells(3).Value = TextBox11.Text
            .Cells(4).Value = TextBox12.Text & virgola
            If ComboBox3.Text = "Esente" Then
                ' Exempt lines store 0, the value controlloartiva looks for; setting ARTIVA and
                ' locking ComboBox6 keeps the exemption controls in play.
                .Cells(6).Value = 0
                ARTIVA = 1
                ComboBox6.Enabled = False
            End If
            If ComboBox3.Text = "4" Or ComboBox3.Text = "10" Or ComboBox3.Text = "20" Then
                .Cells(6).Value = ComboBox3.Text
            End If
            If UBound(Split(TextBox14.Text, ",")) = 1 Then virgola = "" Else virgola = ",00"
            ' The discount passes through CDbl and gets ",00" when it has no comma: "10" becomes
            ' "10,00"; with a comma the number's own text is used.
            .Cells(7).Value = 1 * CDbl(TextBox14.Text) & virgola
            ' Amount is quantity × unit price, e.g. 3 × "12,00" = 36; imponibile subtracts the
            ' discount (36 − 10 = 26) and the total adds VAT from column 6 (26 + 26 × 10/100 =
            ' 28.6). An exempt line's 0 leaves the total at 26.
            .Cells(5).Value = .Cells(1).Value * .Cells(4).Value
            Dim imponibile As Double = .Cells(5).Value - .Cells(7).Value
            .Cells(8).Value = imponibile + imponibile * (.Cells(6).Value / 100)
        End With
        Exit Sub
ErrorHandler:
        If aggiunta Then DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString() & "/" & Date.Now.Month.ToString() & "/" & Date.Now.Year.ToString() & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
    End Sub

End Class
