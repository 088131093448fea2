' Loads a saved order from MySQL into this form, chosen by number in ComboBox7 and year in
' ComboBox1. It fills the header fields, the customer data, the per-line grid and the VAT and
' total summary grids. A non-empty selection runs caricadatifattura, which calls riempifattura.
' That reads the header, sets the VAT rates through RiempicomboIVA and fills the customer fields,
' then calls riempirighefattura to build the line grid and running totals, which
' sistemadecimaliLOAD reformats after each line. All queries share objConnection, which each step
' reopens when needed because riempirighefattura and the error handlers close it.
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient

Partial Public Class zVisualOrdinazione
    Inherits System.Windows.Forms.Form

    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Filled by riempifattura from the order's Giorno column; the methods here do not read it.
    ''' </summary>
    Dim GIORNO As Integer
    ''' <summary>
    ''' Default VAT rates: RiempicomboIVA shows them when the order's rates cannot be read, and
    ''' riempirighefattura compares each line's percentage against them, in order, to pick summary
    ''' row 0 to 3.
    ''' </summary>
    Dim FIVA1 As Integer
    Dim FIVA2 As Integer
    Dim FIVA3 As Integer
    Dim FIVA4 As Integer

    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged

        ' Only a non-empty selection triggers a load; an empty text leaves the form as it is.
        If ComboBox7.Text <> "" Then
            caricadatifattura()

        End If
    End Sub
    Private Sub caricadatifattura()

        riempifattura()

        NumeroRighe = DataGridView1.RowCount

        ' Pages of 20 rows, rounded up. 20 rows give Int(1 + 1 - 0.01) = 1 and 21 rows give
        ' Int(2.04) = 2, so the 0.01 keeps exact multiples of 20 from adding a page. 0 rows give
        ' Int(0.99) = 0.
        NumPagine = Int(1 + (DataGridView1.RowCount / 20 - 0.01))

        ' riempifattura handles its own errors, so the button is enabled after a failed load too.
        Button6.Enabled = True

    End Sub

    ''' <summary>
    ''' Writes the order's four VAT rates into column 1 of DataGridView2 with a '%' suffix and
    ''' passes the same four values to riempiiva. IDF is the order ID found by riempifattura, and
    ''' DataGridView2 must already have rows 0 to 3.
    ''' </summary>
    Private Sub RiempicomboIVA(ByVal IDF As Integer) 'codesto è il CODICE comunicato dall'utente.

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim Reader0 As MySqlDataReader = Nothing
        Try
            'Cerchiamo l'IVA della Fattura.
            Dim strSQL = "SELECT iva1,iva2,iva3,iva4 FROM IvaOrdinazioni WHERE IDfattura=" & IDF & ""
            Dim cmd0 As MySqlCommand = New MySqlCommand(strSQL, objConnection)
            Reader0 = cmd0.ExecuteReader()
            '//////////////////////////////////////////
            Reader0.Read()

            ' Only the first returned row is used.
            DataGridView2.Rows(0).Cells(1).Value = Reader0(0) & "%"
            DataGridView2.Rows(1).Cells(1).Value = Reader0(1) & "%"
            DataGridView2.Rows(2).Cells(1).Value = Reader0(2) & "%"
            DataGridView2.Rows(3).Cells(1).Value = Reader0(3) & "%"
            riempiiva(Reader0(0), Reader0(1), Reader0(2), Reader0(3))
            Reader0.Close()


        Catch ex As Exception
            ' Any failure lands here, including an order with no IvaOrdinazioni row: Read returns
            ' False and Reader0(0) throws. The reader is closed first so the shared connection can
            ' run the next query, then the FIVA defaults are shown instead.
            If Reader0 IsNot Nothing AndAlso Not Reader0.IsClosed Then Reader0.Close()

            'Fattura senza IVA IMPONIBILE = STAMPA CON le aliquote IVA predefinite
            DataGridView2.Rows(0).Cells(1).Value = FIVA1 & "%"
            DataGridView2.Rows(1).Cells(1).Value = FIVA2 & "%"
            DataGridView2.Rows(2).Cells(1).Value = FIVA3 & "%"
            DataGridView2.Rows(3).Cells(1).Value = FIVA4 & "%"
            riempiiva(FIVA1, FIVA2, FIVA3, FIVA4)

        End Try

    End Sub

    Private Sub riempifattura()

        ' From here any runtime error jumps to STOP_Macro and skips the rest of the load; fields
        ' already filled keep their values.
        On Error GoTo STOP_Macro

        cancellafattura()
        Dim sqlCommand As New MySqlCommand


        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        sqlCommand.Connection = objConnection

        '/////////////////////////////////////////////////////////
        'Questa serve per riempire i dati generali della fattura.......
        '/////////////////////////////////////////////////////////
        Dim sql As String = "SELECT Pagamento,ST,SIN,SIM,ARTIVA,Validita,Confermato FROM Ordinazioni WHERE (Numero=@Numero AND Anno=@Anno)"
        Dim cmd4 As MySqlCommand = New MySqlCommand(sql, objConnection)
        cmd4.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmd4.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        ' Numero and Anno are bound as parameters from the two combo boxes. If no order matches,
        ' Read returns False and the first column access raises, sending control to STOP_Macro.
        Dim Reader4 As MySqlDataReader = cmd4.ExecuteReader()
        Reader4.Read()
        ComboBox4.Text = Reader4(0).ToString
        TextBox15.Text = Reader4(1).ToString  'ST
        TextBox16.Text = Reader4(2).ToString  'SIN
        TextBox17.Text = Reader4(3).ToString  'SIM

        TextBox23.Text = Reader4(5).ToString  'validità

        ' Confermato is compared as text, so only exactly "SI" ticks the box.
        If Reader4(6).ToString = "SI" Then
            CheckBox4.Checked = True
        Else
            CheckBox4.Checked = False
        End If
        Dim ARTIVA
        ' Kept after the reader closes; a non-empty value later shows and fills ComboBox6 and
        ' TextBox13.
        ARTIVA = Reader4(4).ToString
        Reader4.Close()

        '/////////////////////////////////////////////////////////

        sql = "SELECT ID FROM Ordinazioni WHERE (Numero=@Numero AND Anno=@Anno)"
        ' The same Numero/Anno pair is queried again for the order ID, which keys every other
        ' table read below.
        Dim cmd1 As MySqlCommand = New MySqlCommand(sql, objConnection)
        cmd1.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmd1.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim Reader1 As MySqlDataReader = cmd1.ExecuteReader()
        '//////////////////////////////////////////
        Reader1.Read()
        Dim ID1 As Integer
        ID1 = Reader1(0)
        '//////////////////////////////////////////
        Reader1.Close()

        RiempicomboIVA(ID1) 'questo si che è determinante per l'IVA. 

        If ARTIVA <> "" Then
            ' Table03 keeps the ID as text in Codice, hence the quotes; only the first matching
            ' row is shown.
            sql = "SELECT CampoA1,Note1 FROM Table03 WHERE Codice='" & ID1 & "'"
            Dim cmd7 As MySqlCommand = New MySqlCommand(sql, objConnection)
            Dim Reader7 As MySqlDataReader = cmd7.ExecuteReader()
            '//////////////////////////////////////////
            Reader7.Read()

            Me.ComboBox6.Visible = True
            Me.TextBox13.Visible = True
            Me.TextBox13.Text = Reader7(1).ToString
            Me.ComboBox6.Text = Reader7(0).ToString
            Reader7.Close()
        End If

        ' Reopened defensively before the next query, as after every step below that may leave the
        ' connection closed.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        '//////////////////////////////////////////
        'Cerco Il giorno della fattura per determinare quale colore delle righe....
        sql = "SELECT Giorno FROM Ordinazioni WHERE (Numero=@Numero AND Anno=@Anno)"
        Dim cmd3 As MySqlCommand = New MySqlCommand(sql, objConnection)
        cmd3.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmd3.Parameters.AddWithValue("@Anno", ComboBox1.Text)

        Dim Reader3 As MySqlDataReader = cmd3.ExecuteReader()
        Reader3.Read()
        GIORNO = Reader3(0)

        'riempi l'intestazione.
        Reader3.Close()
        '///////////////////////////////////////////////////////////////////////////////////////////
        'Questa serve per riempire i dati della ditta.......
        '///////////////////////////////////////////////////////////////////////////////////////////
        Dim NumeroIntestazione As Integer

        NumeroIntestazione = 0

        '////////////Questo popola il COMBOBOX8 /////////////////////////

        sql = "SELECT RagSociale,Cognome,Nome FROM ClienteOrdinazione WHERE Fattura=" & ID1 & ""
        Dim cmd0 As MySqlCommand = New MySqlCommand(sql, objConnection)
        Dim Reader0 As MySqlDataReader = cmd0.ExecuteReader()
        '//////////////////////////////////////////
        Reader0.Read()

        ' Builds the entry to select. With both company name and surname it is "R (C N)", with
        ' only a surname "C N", otherwise the company name alone. It is selected only if an item
        ' with that exact text exists.
        If Reader0(0).ToString <> "" And Reader0(1).ToString <> "" Then
            ComboBox8.SelectedItem = Reader0(0).ToString & " (" & Reader0(1).ToString & " " & Reader0(2).ToString & ")"
        ElseIf Reader0(0).ToString = "" And Reader0(1).ToString <> "" Then
            ComboBox8.SelectedItem = Reader0(1).ToString & " " & Reader0(2).ToString
        Else
            ComboBox8.SelectedItem = Reader0(0).ToString
        End If

        Reader0.Close()
        '///////////////////////////////////////////////////////////////
        '//Va alla routine per il caricamento dei dati del cliente.....

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' Reads the same customer row with the address fields. The textbox order does not follow
        ' the column order: CAP, column 5, goes to TextBox3 and N, column 4, to TextBox4.
        sql = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteOrdinazione WHERE Fattura=" & ID1 & ""
        Dim cmd1A As MySqlCommand = New MySqlCommand(sql, objConnection)
        Dim Reader1A As MySqlDataReader = cmd1A.ExecuteReader()
        '//////////////////////////////////////////
        Reader1A.Read()

        Me.TextBox20.Text = Reader1A(0).ToString
        Me.TextBox19.Text = Reader1A(1).ToString
        Me.TextBox21.Text = Reader1A(2).ToString
        Me.TextBox3.Text = Reader1A(5).ToString
        Me.TextBox4.Text = Reader1A(4).ToString
        Me.TextBox5.Text = Reader1A(3).ToString
        Me.TextBox7.Text = Reader1A(6).ToString
        Me.TextBox18.Text = Reader1A(7).ToString
        Me.TextBox8.Text = Reader1A(8).ToString
        Me.TextBox9.Text = Reader1A(9).ToString
        Me.TextBox22.Text = Reader1A(10).ToString
        Reader1A.Close()

        ' NumeroIntestazione is always 1 when execution gets here, so riempicampicliente runs
        ' after every successful customer read.
        NumeroIntestazione = 1

        '////////////////////////////////////////////////////////////////////////////////
        If NumeroIntestazione = 1 Then riempicampicliente()
        '///////////////////////////////////////////////////////////////////////////////////////////

        riempirighefattura()  'Prima si riempivano tutti i dati e poi le righe. ATTENZIONE nella stringa SELECT mandare solo dati che si riferiscono a questa fattura.
        '////////////////////////////////////////////////////////////////
        If objConnection.State = ConnectionState.Closed Then
            ' riempirighefattura handles its own errors and closes the connection on exit. It is
            ' reopened here, and the load continues even if the lines failed.
            objConnection.Open()
        End If

        Dim TCASSADATI As Integer

        ' Counts Table01 rows for this order by text match on CampoA3. When there is at least one,
        ' the first row's CampoA4 replaces the Validita already shown in TextBox23.
        sql = "SELECT count(CampoA4) FROM Table01 WHERE CampoA3='" & ID1 & "'"
        Dim cmd10 As MySqlCommand = New MySqlCommand(sql, objConnection)
        Dim Reader10 As MySqlDataReader = cmd10.ExecuteReader()
        '//////////////////////////////////////////
        Reader10.Read()

        TCASSADATI = Reader10(0)

        Reader10.Close()

        '//////////////////////////////////////////
        If TCASSADATI > 0 Then

            sql = "SELECT CampoA4 FROM Table01 WHERE CampoA3='" & ID1 & "'"
            Dim cmd9 As MySqlCommand = New MySqlCommand(sql, objConnection)
            Dim Reader9 As MySqlDataReader = cmd9.ExecuteReader()
            '//////////////////////////////////////////
            Reader9.Read()

            TextBox23.Text = Reader9(0).ToString 'Qui carica la VALIDITA'......

            Reader9.Close()

        End If
        '//////////////////////////////////////////

        If objConnection.State = ConnectionState.Open Then
            ' Left closed on success; the next load reopens it.
            objConnection.Close()
        End If

        GoTo FINE

STOP_Macro:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ''Scrittura su file txt)
            Dim formPath As String = Application.StartupPath
            ' Shows the error number, then appends a line with date, time, number and description
            ' to Error.log in the start-up folder, creating the file if needed.
            IO.File.AppendAllText(formPath + "\Error.log", DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " + Err.Number.ToString + " Line:" + Err.Erl.ToString + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description & vbNewLine)
            ' Closing the connection also closes a reader the error left open, so the next
            ' queries on it do not fail.
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Else
        End If
FINE:
    End Sub


    ''' <summary>
    ''' Fills DataGridView1 with one row per ContenutoOrdinazione line of the order and computes
    ''' each line total. Each total is added to its VAT row in DataGridView2 and to the grand totals
    ''' in DataGridView3, and the numbers are then reformatted through sistemadecimaliLOAD.
    ''' </summary>
    Private Sub riempirighefattura()

        'Questo riempe la TABELLA../// PRECEDENTEMENTE AVEVO CHIAMATO QUESTO MODULO riempischeletrofattura() ma il compito è lo stesso!
        Dim SCONTO As Double = 0

        ' Errors are handled here and not passed up, so riempifattura carries on after a failure.
        On Error GoTo STOP_Macro

        Dim sqlCommand As New MySqlCommand


        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        sqlCommand.Connection = objConnection

        '//////////////////////////////////////////
        Dim sql = "SELECT ID FROM Ordinazioni WHERE (Numero=@Numero AND Anno=@Anno)"
        ' Looks up the order ID again from the combo boxes rather than taking it as an argument.
        Dim cmd0 As MySqlCommand = New MySqlCommand(sql, objConnection)
        cmd0.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmd0.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim Reader0 As MySqlDataReader = cmd0.ExecuteReader()
        '//////////////////////////////////////////
        Reader0.Read()
        Dim FATTURA As Integer
        FATTURA = Reader0(0)
        Reader0.Close()
        '/////////////////////////////////////////////////////////////////
        sql = "SELECT count(*) FROM ContenutoOrdinazione WHERE Fattura=" & FATTURA & ""
        Dim cmdC As MySqlCommand = New MySqlCommand(sql, objConnection)
        Dim ReaderC As MySqlDataReader = cmdC.ExecuteReader()
        '//////////////////////////////////////////
        ReaderC.Read()
        Dim CONTAROW As Integer
        CONTAROW = ReaderC(0)
        ReaderC.Close()
        ' Rows are pre-added from COUNT(*) so the loop can index them, and the loop reads exactly
        ' that many rows. DataGridView2 gets one row per rate and DataGridView3 one totals row.
        DataGridView1.Rows.Add(CONTAROW)
        DataGridView2.Rows.Add(4)
        DataGridView3.Rows.Add(1)
        '//////////////////////////////////////////
        sql = "SELECT * FROM ContenutoOrdinazione WHERE Fattura=" & FATTURA & ""
        Dim cmd1 As MySqlCommand = New MySqlCommand(sql, objConnection)
        Dim Reader1 As MySqlDataReader = cmd1.ExecuteReader()
        '//////////////////////////////////////////

        Dim I0 As Integer
        Dim valoreprecedente As Double
        Dim Quantita As Double
        Dim Prezzo As Double
        Dim SCONTO_IVA As Integer
        Dim VALOdec As Double

        Dim sconto1 As Double

        Dim scontoeuro As Double
        Dim scontocalcolato As Double
        Dim SCONTOPERC As Integer
        Dim SCONTORESULT
        Dim IDX As Integer

        For I0 = 0 To CONTAROW - 1  '//Conta le righe della fattura.
            Reader1.Read()
            ' Columns are read by position from SELECT *, so a change in the ContenutoOrdinazione
            ' column order shifts every cell.
            DataGridView1.Rows(I0).Cells(0).Value = Reader1(3).ToString
            DataGridView1.Rows(I0).Cells(1).Value = Reader1(4).ToString
            DataGridView1.Rows(I0).Cells(2).Value = Reader1(8).ToString
            DataGridView1.Rows(I0).Cells(3).Value = Reader1(2).ToString

            ' Column 10 is the unit price, parsed from its text. Cell 5 is quantity (column 4)
            ' times price, for example 3 × 2.5 = 7.5.
            valoreprecedente = CDbl(Reader1(10).ToString)  'LO UTILIZZO PER IL CALCOLO DELL'IMPONIBILE.
            VALOdec = CDbl(Reader1(10).ToString)


            DataGridView1.Rows(I0).Cells(4).Value = Math.Round(valoreprecedente, 2, MidpointRounding.AwayFromZero)
            valoreprecedente = Reader1(4) * Reader1(10) 'QUANTITA*PREZZO.
            DataGridView1.Rows(I0).Cells(5).Value = Math.Round(valoreprecedente, 2, MidpointRounding.AwayFromZero)
            ' Column 6 is a fraction: 0.1 shows as 10 in cell 6 and stays 0.1 in SCONTO.
            If Reader1(6) = 0 Then
                DataGridView1.Rows(I0).Cells(6).Value = "0"
                SCONTO = 0
            Else
                DataGridView1.Rows(I0).Cells(6).Value = (Reader1(6) * 100)
                SCONTO = Reader1(6)  'QUI è il valore normale, sarebbe sul 1.1, 1.2. in termini percentuali sarebbe 0.1, 0.2.  Lo moltiplichramo x 100 per ottenere il valore reale.
            End If
            DataGridView1.Rows(I0).Cells(7).Value = Reader1(7)
            valoreprecedente = ((Reader1(4) * Reader1(5)) - Reader1(7)) + (((Reader1(4) * Reader1(5)) - Reader1(7)) * Reader1(6))

            'tolto il 26/7/2012  e dato un nuovo calcolo.....

            If DataGridView1.Rows(I0).Cells(7).Value <> 0 Then

                ' With a euro discount e in cell 7, the total is (P + (P - e/Q) × pct/100) × Q -
                ' e, rounded once. For P 10, Q 2, e 4 and pct 10: (10 + 8 × 0.1) × 2 - 4 = 17.6. A
                ' zero quantity gives NaN here rather than an error.
                Prezzo = VALOdec
                scontoeuro = DataGridView1.Rows(I0).Cells(7).Value
                Quantita = DataGridView1.Rows(I0).Cells(1).Value
                ' SCONTOPERC is an Integer, so a fractional percentage is rounded to a whole
                ' number (12.5 becomes 12).
                SCONTOPERC = (SCONTO * 100)

                sconto1 = Math.Round(Prezzo * Quantita - scontoeuro, 2, MidpointRounding.AwayFromZero)

                scontocalcolato = Math.Round(sconto1 * SCONTOPERC / 100, 2, MidpointRounding.AwayFromZero)

                SCONTORESULT = Math.Round((Prezzo + ((Prezzo - scontoeuro / Quantita) * SCONTOPERC / 100)) * Quantita - scontoeuro, 2, MidpointRounding.AwayFromZero)

                DataGridView1.Rows(I0).Cells(8).Value = SCONTORESULT

            Else

                Dim SCONTOPERC1 As Integer
                ' Without a euro discount, the unit price plus the percentage is rounded first and
                ' then multiplied by quantity: P 10, pct 10, Q 3 give 11 × 3 = 33. The product is
                ' not rounded again, so it can carry more than two decimals.
                SCONTOPERC1 = (SCONTO * 100)

                DataGridView1.Rows(I0).Cells(8).Value = Math.Round(VALOdec + (VALOdec * (SCONTOPERC1 / 100)) - DataGridView1.Rows(I0).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(I0).Cells(1).Value


            End If

            '///////////////////////////////////////////////////////////
            'Situiamo qui il carica IVA e TOTALE.......

            IDX = 0

            ' Picks the summary row by comparing cell 6 with FIVA1 to FIVA4 in that order. The
            ' first match wins, and a value matching none leaves IDX at 0.
            Select Case DataGridView1.Rows(I0).Cells(6).Value.ToString
                Case FIVA1
                    IDX = 0
                    SCONTO_IVA = FIVA1
                Case FIVA2
                    IDX = 1
                    SCONTO_IVA = FIVA2
                Case FIVA3
                    IDX = 2
                    SCONTO_IVA = FIVA3
                Case FIVA4
                    IDX = 3
                    SCONTO_IVA = FIVA4
            End Select

            '/////////////////////////////////////////////////////

            DataGridView2.Rows(IDX).Cells(0).Value = (DataGridView2.Rows(IDX).Cells(0).Value + DataGridView1.Rows(I0).Cells(5).Value) * 1
            ' Running sums per rate: column 0 holds line values, 2 euro discounts and 3 line
            ' totals. After the first line these cells hold text from sistemadecimaliLOAD such as
            ' "12,50"; adding a number converts that text back under the current culture, and * 1
            ' keeps the result numeric.
            DataGridView2.Rows(IDX).Cells(2).Value = (DataGridView2.Rows(IDX).Cells(2).Value + DataGridView1.Rows(I0).Cells(7).Value) * 1
            DataGridView2.Rows(IDX).Cells(3).Value = (DataGridView2.Rows(IDX).Cells(3).Value + DataGridView1.Rows(I0).Cells(8).Value) * 1

            ' Grand totals in the single DataGridView3 row: euro discounts in cell 0, line totals
            ' in cell 1.
            DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(I0).Cells(7).Value * 1)
            DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(I0).Cells(8).Value * 1)

            ' Runs after every line, so the running sums are read back as formatted text on the
            ' next pass.
            Call sistemadecimaliLOAD(I0)
            '////////////////////////////////////////////////////////////
        Next I0

        Reader1.Close()

        ' riempifattura reopens the connection for its remaining queries.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If



        GoTo FINE

STOP_Macro:
        ' Same reporting as in riempifattura; rows already filled keep their values.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ''Scrittura su file txt)
            Dim formPath As String = Application.StartupPath
            IO.File.AppendAllText(formPath + "\Error.log", DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " + Err.Number.ToString + " Line:" + Err.Erl.ToString + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description & vbNewLine)
            ' Closing the connection also closes a reader the error left open, so the next
            ' queries on it do not fail.
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Else
        End If
FINE:
    End Sub


    ''' <summary>
    ''' Turns the numbers of row riga, and every summary cell, into text with at least two decimals
    ''' after a comma. "12,5" becomes "12,50", "12" becomes "12,00" and "12,345" is left unchanged.
    ''' It relies on CStr writing a comma as decimal separator.
    ''' </summary>
    Private Sub sistemadecimaliLOAD(ByVal riga As Integer)

        Dim vaccaa As Object
        Dim valoresomma As String
        vaccaa = ""
        Dim ARRAY As Array

        valoresomma = CStr(DataGridView1.Rows(riga).Cells(4).Value)
        ARRAY = Split(valoresomma, ",")
        ' With exactly one comma, its position tells how many digits follow: one digit gets "0"
        ' and none gets "00". Any other value, including one with no comma, gets ",00".
        If UBound(ARRAY) = 1 Then
            If valoresomma.LastIndexOf(",") = valoresomma.Length - 2 Then
                vaccaa = "0"
            ElseIf valoresomma.LastIndexOf(",") = valoresomma.Length - 1 Then
                vaccaa = "00"
            Else
                vaccaa = ""
            End If
        Else
            vaccaa = ",00"
        End If

        DataGridView1.Rows(riga).Cells(4).Value = valoresomma & vaccaa
        '/////////////////////////////riga 2
        valoresomma = CStr(DataGridView1.Rows(riga).Cells(5).Value)
        vaccaa = ""
        ARRAY = Split(valoresomma, ",")
        If UBound(ARRAY) = 1 Then
            If valoresomma.LastIndexOf(",") = valoresomma.Length - 2 Then
                vaccaa = "0"
            ElseIf valoresomma.LastIndexOf(",") = valoresomma.Length - 1 Then
                vaccaa = "00"
            Else
                vaccaa = ""
            End If
        Else
            vaccaa = ",00"
        End If

        DataGridView1.Rows(riga).Cells(5).Value = valoresomma & vaccaa
        '/////////////////////////////riga 3

        valoresomma = CStr(DataGridView1.Rows(riga).Cells(7).Value)
        vaccaa = ""
        ARRAY = Split(valoresomma, ",")
        If UBound(ARRAY) = 1 Then
            If valoresomma.LastIndexOf(",") = valoresomma.Length - 2 Then
                vaccaa = "0"
            ElseIf valoresomma.LastIndexOf(",") = valoresomma.Length - 1 Then
                vaccaa = "00"
            Else
                vaccaa = ""
            End If
        Else
            vaccaa = ",00"
        End If

        DataGridView1.Rows(riga).Cells(7).Value = valoresomma & vaccaa
        '/////////////////////////////riga 4
        valoresomma = CStr(DataGridView1.Rows(riga).Cells(8).Value)
        vaccaa = ""
        ARRAY = Split(valoresomma, ",")
        If UBound(ARRAY) = 1 Then
            If valoresomma.LastIndexOf(",") = valoresomma.Length - 2 Then
                vaccaa = "0"
            ElseIf valoresomma.LastIndexOf(",") = valoresomma.Length - 1 Then
                vaccaa = "00"
            Else
                vaccaa = ""
            End If
        Else
            vaccaa = ",00"
        End If

        DataGridView1.Rows(riga).Cells(8).Value = valoresomma & vaccaa
        '////////////// CI SONO 4 IVA ////////////////
        Dim NUMEROCOLONNE As Integer
        Dim NUMEROIVA As Integer
        Dim valoresommaIVA As String
        valoresommaIVA = ""
        For NUMEROIVA = 0 To 3
            For NUMEROCOLONNE = 0 To 3
                ' Column 1 holds the rate with "%" and is skipped. Columns 0, 2 and 3 of all four
                ' rate rows are reformatted on every call, which leaves already padded values as
                ' they are.
                If NUMEROCOLONNE = 1 Then
                Else
                    valoresomma = CStr(DataGridView2.Rows(NUMEROIVA).Cells(NUMEROCOLONNE).Value)
                    vaccaa = ""
                    ARRAY = Split(valoresomma, ",")
                    If UBound(ARRAY) = 1 Then
                        If valoresomma.LastIndexOf(",") = valoresomma.Length - 2 Then
                            vaccaa = "0"
                        ElseIf valoresomma.LastIndexOf(",") = valoresomma.Length - 1 Then
                            vaccaa = "00"
                        Else
                            vaccaa = ""
                        End If
                    Else
                        vaccaa = ",00"
                    End If
                    DataGridView2.Rows(NUMEROIVA).Cells(NUMEROCOLONNE).Value = valoresomma & vaccaa
                End If
            Next NUMEROCOLONNE
        Next NUMEROIVA

        '////////////// TOTALI ////////////////
        valoresommaIVA = ""
        ' Both grand totals in DataGridView3 get the same padding.
        For NUMEROCOLONNE = 0 To 1
            valoresomma = CStr(DataGridView3.Rows(0).Cells(NUMEROCOLONNE).Value)
            vaccaa = ""
            ARRAY = Split(valoresomma, ",")
            If UBound(ARRAY) = 1 Then
                If valoresomma.LastIndexOf(",") = valoresomma.Length - 2 Then
                    vaccaa = "0"
                ElseIf valoresomma.LastIndexOf(",") = valoresomma.Length - 1 Then
                    vaccaa = "00"
                Else
                    vaccaa = ""
                End If
            Else
                vaccaa = ",00"
            End If
            DataGridView3.Rows(0).Cells(NUMEROCOLONNE).Value = valoresomma & vaccaa
        Next NUMEROCOLONNE

    End Sub


End Class
