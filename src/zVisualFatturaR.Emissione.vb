' Saves an invoice that is picked by year, month and number, and fills the lists used to pick it.
' emettifattura looks up the invoice ID from the number and year boxes. It then writes header
' fields, a copy of the company data and a copy of the supplier data, replaces the line items with
' the grid rows, and logs the action. The year and month handlers chain riempimesi and
' riempinumeri, so each choice refills the next list from FattureR. All database work goes through
' the shared objConnection, and at most one reader is open on it at a time. The text-box handlers
' keep the three amount fields to digits and commas.
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Imports System.IO
Imports Microsoft.Office.Interop

Imports System.Math

Partial Public Class zVisualFatturaR
    Inherits Form

    ''' <summary>
    ''' Every step runs as its own statement with no transaction, so an error part-way leaves the
    ''' earlier updates and deletes written. It expects ComboBox7 and ComboBox1 to hold the number
    ''' and year of an invoice that already exists.
    ''' </summary>
    Private Sub emettifattura()
        ' Any runtime error jumps to ByPass, which shows a message and appends to Error.log
        ' instead of throwing to the caller.
        On Error GoTo ByPass
        Dim ConnessioneGenerica As New MySqlCommand
        ' The connection must be closed on entry, because Open on an already open connection
        ' raises an error and the method then goes straight to ByPass.
        objConnection.Open()

        ConnessioneGenerica.Connection = objConnection
        Dim IVA As Double
        IVA = 0

        'trovo ID DELLA FATTURA

        'cerco il numero fattura
        Dim myComm3 As MySqlCommand
        Dim myReader3 As MySqlDataReader
        Dim IDFattura As Integer

        Dim data As Date = DateTime.Now.Date

        Dim GiornoCorrente As Integer = data.Day
        Dim mese As Integer = data.Month
        Dim anno As Integer = data.Year

        Dim Testo As String
        ' The empty Numerazione filter matches the one in riempimesi and riempinumeri, so only
        ' invoices offered in those lists are found. If no row matches, Read returns False and
        ' reading column 0 raises an error, so nothing is written.
        Testo = "SELECT ID FROM FattureR WHERE Numero=@Numero AND Anno=@Anno AND Numerazione=''"

        myComm3 = New MySqlCommand(Testo, objConnection)
        myComm3.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        myComm3.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        myReader3 = myComm3.ExecuteReader
        myReader3.Read()
        IDFattura = myReader3(0)

        ' The reader must be closed before the next command runs, since one connection allows only
        ' one open data reader.
        myReader3.Close()

        'aggiorno le testate
        Testo = "UPDATE FattureR SET Numero=@Numero,Giorno=@Giorno,Mese=@Mese," &
        "Anno=@Anno,Pagamento=@Pagamento," &
        "ST=@ST,SIN=@SIN,SIM=@SIM WHERE ID=@ID"

        ' The day comes from GIORNO as it stands, not from the current date. The month is the
        ' ComboBox9 text, and ST, SIN and SIM are the box texts as typed, commas included, with no
        ' replacement.
        Dim myCommand8 As New MySqlCommand(Testo, objConnection)
        myCommand8.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        myCommand8.Parameters.AddWithValue("@Giorno", GIORNO)
        myCommand8.Parameters.AddWithValue("@Mese", ComboBox9.Text)
        myCommand8.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        myCommand8.Parameters.AddWithValue("@Pagamento", ComboBox4.Text)
        myCommand8.Parameters.AddWithValue("@ST", TextBox15.Text)
        myCommand8.Parameters.AddWithValue("@SIN", TextBox16.Text)
        myCommand8.Parameters.AddWithValue("@SIM", TextBox17.Text)
        myCommand8.Parameters.AddWithValue("@ID", IDFattura)

        Dim myAdapter8 As MySqlDataAdapter

        ' ExecuteScalar is used only to run the statement; the returned value is not used.
        myAdapter8 = myCommand8.ExecuteScalar

        'scrivo i dati delle ditta
        Testo = "SELECT * FROM DatiFatture"

        ' Only the first row of DatiFatture is read. Its fields are taken by position 1 to 10 and
        ' column 0 is skipped, so a change in that table's column order would shift every copied
        ' value.
        Dim myComm As New MySqlCommand(Testo, objConnection)
        Dim myReader As MySqlDataReader

        myReader = myComm.ExecuteReader
        myReader.Read()

        Dim NomeDitta As String = myReader(1).ToString
        Dim ViaDitta As String = myReader(2).ToString
        Dim CivicoDitta As String = myReader(3).ToString
        Dim CAPDitta As String = myReader(4).ToString
        Dim CittaDitta As String = myReader(5).ToString
        Dim StatoDitta As String = myReader(6).ToString
        Dim PivaDitta As String = myReader(7).ToString
        Dim CodfisDitta As String = myReader(8).ToString
        Dim ProvDitta As String = myReader(9).ToString
        Dim LogoDitta As String = myReader(10).ToString

        myReader.Close()

        ' The company province read from column 9 is written to the Reg column of the invoice's
        ' heading row.
        Testo = "UPDATE IntestazioneFatturaR SET Nome=@Nome,Via=@Via,N=@N," &
        "CAP=@CAP,Citta=@Citta,Stato=@Stato,Piva=@Piva,CF=@CF," &
        "Reg=@Reg,Logo=@Logo WHERE Fattura=@Fattura"

        Dim myCommand As New MySqlCommand(Testo, objConnection)
        myCommand.Parameters.AddWithValue("@Nome", NomeDitta)
        myCommand.Parameters.AddWithValue("@Via", ViaDitta)
        myCommand.Parameters.AddWithValue("@N", CivicoDitta)
        myCommand.Parameters.AddWithValue("@CAP", CAPDitta)
        myCommand.Parameters.AddWithValue("@Citta", CittaDitta)
        myCommand.Parameters.AddWithValue("@Stato", StatoDitta)
        myCommand.Parameters.AddWithValue("@Piva", PivaDitta)
        myCommand.Parameters.AddWithValue("@CF", CodfisDitta)
        myCommand.Parameters.AddWithValue("@Reg", ProvDitta)
        myCommand.Parameters.AddWithValue("@Logo", LogoDitta)
        myCommand.Parameters.AddWithValue("@Fattura", IDFattura)

        Dim myAdapter As MySqlDataAdapter

        myAdapter = myCommand.ExecuteScalar

        'scrivo il cliente


        Testo = "SELECT count(*) FROM Fornitori WHERE ID=@ID"
        ' Counting first lets a supplier that was deleted take the Else branch, instead of failing
        ' on an empty read.
        Dim myQuery As New MySqlCommand(Testo, objConnection)
        ' The supplier ID is taken from CLIENTE at the position selected in ComboBox8, the supplier
        ' list. With no supplier chosen no supplier is found.
        myQuery.Parameters.AddWithValue("@ID", If(ComboBox8.SelectedIndex < 0, 0, CLIENTE(ComboBox8.SelectedIndex)))
        Dim myRead As MySqlDataReader

        myRead = myQuery.ExecuteReader
        myRead.Read()
        ' The count is kept and the reader closed, since the commands below run on the same
        ' connection.
        Dim presente As Integer = myRead(0)
        myRead.Close()
        ' Only a count of exactly 1 uses the stored supplier. Zero, or more than one match, falls
        ' back to the values shown on screen.
        If presente = 1 Then
            'il clioente esiste

            Testo = "SELECT * FROM Fornitori WHERE ID=@ID"
            ' Fornitori has its own layout: the fields come from positions 1 to 7, 11 for the
            ' state and 31 for the province, which differ from the DatiFatture positions above.
            Dim myQueryClienti As New MySqlCommand(Testo, objConnection)
            myQueryClienti.Parameters.AddWithValue("@ID", CLIENTE(ComboBox8.SelectedIndex))
            Dim myReaderClienti As MySqlDataReader


            myReaderClienti = myQueryClienti.ExecuteReader
            myReaderClienti.Read()

            Dim ProvCliente As Object

            NomeDitta = myReaderClienti(1).ToString
            ViaDitta = myReaderClienti(2).ToString
            CivicoDitta = myReaderClienti(3).ToString
            CAPDitta = myReaderClienti(4).ToString
            CittaDitta = myReaderClienti(5).ToString
            PivaDitta = myReaderClienti(6).ToString
            CodfisDitta = myReaderClienti(7).ToString
            ProvCliente = myReaderClienti(31).ToString
            StatoDitta = myReaderClienti(11).ToString


            myReaderClienti.Close()

            Dim Intestazione As Object = ""
            ' The heading type is "R" when RadioButton1 is checked and "CN" otherwise; the same
            ' choice is repeated in the Else branch.
            If RadioButton1.Checked Then
                Intestazione = "R"
            Else
                Intestazione = "CN"
            End If

            ' The supplier data is copied into the invoice's own ClienteFatturaR row. Later edits
            ' to Fornitori therefore do not change an invoice that has already been saved.
            Testo = "UPDATE ClienteFatturaR SET Nome=@Nome,Via=@Via,N=@N," &
            "CAP=@CAP,Città=@Citta,Piva=@Piva,CF=@CF," &
            "Stato=@Stato,Prov=@Prov,Intestazione=@Intestazione WHERE Fattura=@Fattura"

            Dim myCommand9 As New MySqlCommand(Testo, objConnection)
            myCommand9.Parameters.AddWithValue("@Nome", NomeDitta)
            myCommand9.Parameters.AddWithValue("@Via", ViaDitta)
            myCommand9.Parameters.AddWithValue("@N", CivicoDitta)
            myCommand9.Parameters.AddWithValue("@CAP", CAPDitta)
            myCommand9.Parameters.AddWithValue("@Citta", CittaDitta)
            myCommand9.Parameters.AddWithValue("@Piva", PivaDitta)
            myCommand9.Parameters.AddWithValue("@CF", CodfisDitta)
            myCommand9.Parameters.AddWithValue("@Stato", StatoDitta)
            myCommand9.Parameters.AddWithValue("@Prov", ProvCliente)
            myCommand9.Parameters.AddWithValue("@Intestazione", Intestazione)
            myCommand9.Parameters.AddWithValue("@Fattura", IDFattura)

            Dim myAdapter9 As MySqlDataAdapter

            myAdapter9 = myCommand9.ExecuteScalar
        Else
            ' The warning is only informational; execution continues and saves the text-box values
            ' in place of the stored record.
            MsgBox("I Dati del Cliente sono stati rimossi dal DataBase!" & Chr(13) & "La fattura sarà emessa con i dati visualizzati.", MsgBoxStyle.Exclamation)


            Dim Intestazione As Object = ""
            If RadioButton1.Checked Then
                Intestazione = "R"
            Else
                Intestazione = "CN"
            End If

            ' The shown supplier goes to this received invoice's row, each box to its own column.
            Testo = "UPDATE ClienteFatturaR SET Nome=@Nome,Via=@Via,N=@N," &
            "CAP=@CAP,Città=@Citta,Piva=@Piva,CF=@CF," &
            "Stato=@Stato,Provincia=@Prov,Intestazione=@Intestazione WHERE Fattura=@Fattura"

            Dim myCommand9 As New MySqlCommand(Testo, objConnection)
            myCommand9.Parameters.AddWithValue("@Nome", TextBox21.Text)
            myCommand9.Parameters.AddWithValue("@Via", TextBox4.Text)
            myCommand9.Parameters.AddWithValue("@N", TextBox5.Text)
            myCommand9.Parameters.AddWithValue("@CAP", TextBox7.Text)
            myCommand9.Parameters.AddWithValue("@Citta", TextBox3.Text)
            myCommand9.Parameters.AddWithValue("@Piva", TextBox8.Text)
            myCommand9.Parameters.AddWithValue("@CF", TextBox9.Text)
            myCommand9.Parameters.AddWithValue("@Stato", TextBox18.Text)
            myCommand9.Parameters.AddWithValue("@Prov", TextBox22.Text)
            myCommand9.Parameters.AddWithValue("@Intestazione", Intestazione)
            myCommand9.Parameters.AddWithValue("@Fattura", IDFattura)

            Dim myAdapter9 As MySqlDataAdapter

            myAdapter9 = myCommand9.ExecuteScalar
        End If

        'cancello le stampe precenti
        Testo = "DELETE FROM ContenutoFatturaR WHERE Fattura=@Fattura"
        ' All earlier lines of this invoice are deleted before the grid is written back. Saving
        ' twice therefore replaces the lines instead of duplicating them, and an empty grid leaves
        ' the invoice with no lines.
        Dim myQuery2 As New MySqlCommand(Testo, objConnection)
        myQuery2.Parameters.AddWithValue("@Fattura", IDFattura)

        Dim da2 As MySqlDataAdapter

        da2 = myQuery2.ExecuteScalar

        'inserisco i prodotti
        Dim i As Integer
        Dim ProdottoiId, Descrizione, um, qty, prezzo, AliquotaIVA, Sconto As String


        ' Grid cells map to columns as follows: cell 0 to Un, cell 1 to Quantità, cell 2 to
        ' CODICE, cell 3 to Descrizione, and cell 4 to both PrezzoUni and Prez3. Cell 6 is the
        ' rate and cell 7 the discount; cell 5 is not read. An empty cell is sent as an empty
        ' string through If(x, "").
        For i = 0 To DataGridView1.RowCount - 1

            Descrizione = DataGridView1.Rows(i).Cells(3).Value
            ProdottoiId = DataGridView1.Rows(i).Cells(0).Value
            um = DataGridView1.Rows(i).Cells(1).Value
            qty = DataGridView1.Rows(i).Cells(2).Value
            prezzo = DataGridView1.Rows(i).Cells(4).Value

            AliquotaIVA = DataGridView1.Rows(i).Cells(6).Value

            Sconto = DataGridView1.Rows(i).Cells(7).Value

            ' Each row takes its own rate from its cell, so "22" gives 0.22 and the "0" of an exempt
            ' row gives 0; the four checks below give the same values.
            IVA = AliquotaIVA / 100
            If AliquotaIVA = "4" Then
                IVA = 0.04
            End If
            If AliquotaIVA = "10" Then
                IVA = 0.1
            End If
            If AliquotaIVA = "20" Then
                IVA = 0.2
            End If
            If AliquotaIVA = "Esente" Then
                IVA = 0
            End If

            ' One row is inserted per grid row, each with the same invoice ID. For example, price
            ' "4,50" with discount "10,5" is stored as "4.50" and "10.5".
            Testo = "INSERT INTO ContenutoFatturaR (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & _
              "@Fattura,@Descrizione,@Un,@Quantita,@PrezzoUni,@AliquotaIVA,@Sconto,@CODICE,@Prez3)"

            Dim myCommand7 As New MySqlCommand(Testo, objConnection)
            myCommand7.Parameters.AddWithValue("@Fattura", IDFattura)
            myCommand7.Parameters.AddWithValue("@Descrizione", If(Descrizione, ""))
            myCommand7.Parameters.AddWithValue("@Un", If(ProdottoiId, ""))
            myCommand7.Parameters.AddWithValue("@Quantita", If(um, ""))
            ' Amounts go with a decimal point, as the server reads "4,50" as 4. The rate is stored
            ' as a fraction, not as the grid text. The code (cell 2) and the shown price go to
            ' CODICE and Prez3, which loading the invoice reads.
            myCommand7.Parameters.AddWithValue("@PrezzoUni", If(prezzo, "").Replace(",", "."))
            myCommand7.Parameters.AddWithValue("@AliquotaIVA", IVA)
            myCommand7.Parameters.AddWithValue("@Sconto", If(Sconto, "").Replace(",", "."))
            myCommand7.Parameters.AddWithValue("@CODICE", If(qty, ""))
            myCommand7.Parameters.AddWithValue("@Prez3", If(prezzo, "").Replace(",", "."))

            Dim myAdapter7 As MySqlDataAdapter

            myAdapter7 = myCommand7.ExecuteScalar

        Next

        ' This guard reopens the connection if something above closed it, so the log insert still
        ' runs.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' The operator name is read from the main form's TextBox6 at the time of saving.
        Dim Operatore As String = Principale.TextBox6.Text
        'Data,Ora,Testo,Utente
        Testo = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,@Testo,@Utente);"
        Dim myComm6 As New MySqlCommand(Testo, objConnection)
        myComm6.Parameters.AddWithValue("@Data", Principale.DataMySql(Now.Date, "D"))
        ' Ora joins the date string with hour, minute and second without zero padding, so 09:05:07
        ' is written as the date, a space and "9:5:7".
        myComm6.Parameters.AddWithValue("@Ora", Principale.DataMySql(Now.Date, "D") & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second)
        ' With number 12 selected, the text reads "Modificata la Fattura N°12 del " followed by
        ' the ComboBox1 year.
        myComm6.Parameters.AddWithValue("@Testo", "Modificata la Fattura N°" & ComboBox7.Text & " del " & ComboBox1.Text)
        myComm6.Parameters.AddWithValue("@Utente", Operatore)
        Dim myAdapter6 As MySqlDataAdapter
        myAdapter6 = myComm6.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


        '''''''''''''

        myRead.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' The label is also reached on success; Err.Number is then 0 and nothing is reported.
ByPass:

        If Err.Number = 0 Then
        Else
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf &
                     "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            ' Each error adds one line to Error.log in the program folder, with the day, time,
            ' error number, form name and description. The file is created on first use.
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log",
         DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() &
         " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number &
         " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Only digits, backspace (code 8) and comma are accepted. A point is rejected, so "12,50" can
    ''' be typed but "12.50" cannot.
    ''' </summary>
    Private Sub TextBox15_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox15.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = Asc(",") Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Clicking clears the "0,00" default so the user can type a fresh amount. Any other text is
    ''' left as it is.
    ''' </summary>
    Private Sub TextBox15_MouseClick(sender As Object, e As MouseEventArgs) Handles TextBox15.MouseClick
        If TextBox15.Text = "0,00" Then
            TextBox15.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' The same digit, backspace and comma filter applies to the SIN amount.
    ''' </summary>
    Private Sub TextBox16_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox16.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = Asc(",") Then e.Handled = True
    End Sub

    ''' <summary>
    ''' The "0,00" default is cleared on click here as well.
    ''' </summary>
    Private Sub TextBox16_MouseClick(sender As Object, e As MouseEventArgs) Handles TextBox16.MouseClick
        If TextBox16.Text = "0,00" Then
            TextBox16.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' The same filter applies to the SIM amount.
    ''' </summary>
    Private Sub TextBox17_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox17.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = Asc(",") Then e.Handled = True
    End Sub

    ''' <summary>
    ''' The "0,00" default is cleared on click here as well.
    ''' </summary>
    Private Sub TextBox17_MouseClick(sender As Object, e As MouseEventArgs) Handles TextBox17.MouseClick
        If TextBox17.Text = "0,00" Then
            TextBox17.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Choosing a year refills the month list. The number list is disabled and emptied, so the user
    ''' must pick a month and then a number before saving. The "Selezionare" placeholder does
    ''' nothing.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged_1(sender As System.Object, e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        'cliente selezionato
        If ComboBox1.Text = "Selezionare" Then
        Else
            ComboBox9.Enabled = True
            riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            ' cancellafattura runs after the number box is cleared, so it sees no invoice
            ' selected.
            cancellafattura()
        End If
    End Sub
    ''' <summary>
    ''' This fills ComboBox9 with the distinct months that have invoices with empty Numerazione in
    ''' the chosen year.
    ''' </summary>
    Private Sub riempimesi()
        On Error GoTo ByPass

        Dim ConnessioneGenerica As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ConnessioneGenerica.Connection = objConnection

        'cerco la quantità di fatture presente nell'anno prescelto
        Dim myCommand As New MySqlCommand("SELECT count(*) FROM (SELECT DISTINCT Mese FROM FattureR WHERE Anno=@Anno AND Numerazione ='') AS Mesi", objConnection)
        ' The count is read first; its value sets how many rows the loop below reads.
        myCommand.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim myReader As MySqlDataReader = myCommand.ExecuteReader
        myReader.Read()
        Dim numero As Integer = myReader(0)
        myReader.Close()

        Dim m As Integer

        ' The list is cleared first, so months from the previous year never remain.
        ComboBox9.Items.Clear()
        'se presenti dentro le aggiungo al comboBox
        If numero <> 0 Then

            ' The same DISTINCT subquery as the count is used, so for example a count of 3 reads
            ' exactly three month rows.
            Dim myCommand2 As New MySqlCommand("SELECT Mese FROM (SELECT DISTINCT Mese FROM FattureR WHERE Anno=@Anno AND Numerazione ='') AS Mesi", objConnection)
            myCommand2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
            Dim myReader2 As MySqlDataReader = myCommand2.ExecuteReader
            For m = 0 To numero - 1 Step 1
                myReader2.Read()
                ComboBox9.Items.Add(myReader2(0))
            Next
            myReader2.Close()

            ' With months found the box shows the placeholder, and its handler ignores that text.
            ' With none it shows "Nessuna fattura" and is disabled.
            ComboBox9.Text = "Selezionare"
            ComboBox9.Enabled = True
        Else
            ComboBox9.Text = "Nessuna fattura"
            ComboBox9.Enabled = False
        End If

        ' The connection is closed only if open; an error above skips this and leaves it open.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
ByPass:
        If Err.Number = 0 Then
        Else
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf &
                     "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log",
         DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() &
         " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number &
         " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub
    ''' <summary>
    ''' This fills ComboBox7 with the numbers of invoices with empty Numerazione in the chosen year
    ''' and month, using the same count-then-read pattern as riempimesi.
    ''' </summary>
    Private Sub riempinumeri()
        On Error GoTo ByPass

        Dim ConnessioneGenerica As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ConnessioneGenerica.Connection = objConnection

        'cerco la quantità di fatture presente nell'anno prescelto
        Dim myCommand As New MySqlCommand("SELECT count(*) FROM FattureR WHERE Anno=@Anno AND Mese=@Mese AND Numerazione =''", objConnection)
        ' Both filters take the combo texts as they are, so the month must match the stored Mese
        ' value exactly.
        myCommand.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        myCommand.Parameters.AddWithValue("@Mese", ComboBox9.Text)
        Dim myReader As MySqlDataReader = myCommand.ExecuteReader
        myReader.Read()
        Dim numero As Integer = myReader(0)
        myReader.Close()

        Dim m As Integer

        ComboBox7.Items.Clear()
        'se presenti dentro le aggiungo al comboBox
        If numero <> 0 Then
            ' The loop reads exactly the counted number of rows; numbers appear in the order the
            ' server returns them.
            Dim myCommand2 As New MySqlCommand("SELECT Numero FROM FattureR WHERE Anno=@Anno AND Mese=@Mese AND Numerazione =''", objConnection)
            myCommand2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
            myCommand2.Parameters.AddWithValue("@Mese", ComboBox9.Text)
            Dim myReader2 As MySqlDataReader = myCommand2.ExecuteReader

            For m = 0 To numero - 1 Step 1
                myReader2.Read()
                ComboBox7.Items.Add(myReader2(0))
            Next
            myReader2.Close()

            ' When numbers are found the box shows the placeholder text; otherwise "Nessuna
            ' fattura" is shown and the box is disabled, so no invoice can be chosen.
            ComboBox7.Text = "Selezionare"
            ComboBox7.Enabled = True
        Else
            ComboBox7.Text = "Nessuna fattura"
            ComboBox7.Enabled = False
        End If

        ' The connection is closed again so that emettifattura can open it.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
ByPass:
        If Err.Number = 0 Then
        Else
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf &
                     "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log",
         DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() &
         " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number &
         " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

    End Sub

    ''' <summary>
    ''' Choosing a month refills the number list and then calls cancellafattura. The "Selezionare"
    ''' placeholder does nothing.
    ''' </summary>
    Private Sub ComboBox9_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged
        If ComboBox9.Text = "Selezionare" Then
        Else
            ComboBox7.Enabled = True
            riempinumeri()
            cancellafattura()
        End If
    End Sub
End Class
