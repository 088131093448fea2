' Shows a customer's open cart and a filtered product list for a chosen warehouse. On Shown it
' stores the Table19 marker in the shared controlloDUE_ZERO flag, fills the customer and warehouse
' lists, captions the extra-data checkboxes from Table04 and loads the cart. Choosing a customer
' in ComboBox1 reloads the cart through CaricaCarrello. ComboBox1 holds display names and
' ComboBox2 the customer IDs at the same index, and the queries read the ID from there. Each query
' routine shown opens the shared objConnection only if it is closed and closes it when done.
Imports System.IO
Imports System.Data.OleDb
Imports System.Data
Imports System.Security
Partial Public Class Carrello
    Inherits System.Windows.Forms.Form

    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Guard for CaricaCarrello: the value 1 makes it return without touching the grid or the
    ''' totals, and Shown sets it to 0 so the first load goes through.
    ''' </summary>
    Dim Apertura As Integer

    'Gestisco la chiusura del form "SchedaCliente" e invio un messaggio al form "Principale"
    Private Sub Carrello_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Runs only when the form was opened with a customer ID in TextBoxIDCli; SchedaCliente is
        ' then closed and shown again as an MDI child of Principale.
        If TextBoxIDCli.Text <> "" Then
            SchedaCliente.Close()
            SchedaCliente.MdiParent = Principale
            SchedaCliente.Show()
        End If
    End Sub

    'Visualizzo solo a chi è Amministratore il campo IVA
    Private Sub Carrello_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' The test is an exact match on the text of Principale.TextBox1, so any other text, empty
        ' included, hides these controls; TextBox21 shows the TOTIVATO total that CaricaCarrello
        ' computes.
        If Principale.TextBox1.Text <> "Amministratore" Then
            DataGridView2.Columns(6).Visible = False
            CheckBox6.Visible = False
            TextBox21.Visible = False
        Else
            DataGridView2.Columns(6).Visible = True
            CheckBox6.Visible = True
            TextBox21.Visible = True
        End If
    End Sub

    'Carico la combobox e carico il carrello
    Private Sub Carrello_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        'Controllo se sono nel programma nuovo o vecchio
        controllo2_0()
        ' controllo2_0 must run first, because setting the selection in riempicomboclienti can
        ' fire ComboBox1_SelectedIndexChanged and so CaricaCarrello, which reads
        ' controlloDUE_ZERO.
        riempicomboclienti()
        riempicombomagazzini()
        caricaDIPENDENTI()

        AssegnaDatiMerce()

        ' Label10 is filled later by NUOVORIEMPI with the product count, so it stays empty until a
        ' product list is loaded.
        Label10.Text = ""

        ControllaROL()

        'Carico il cliente quando avvio il form solo se è già selezionato un cliente altrimenti la dimensione dei prodotti nel carrello sarà anomala (più grande del normale)
        'mettendo la variabile a 0 forzo anche il successivo caricamento del carrello
        Apertura = 0
        ' When both conditions hold, CaricaCarrello runs twice; each call clears DataGridView1 and
        ' the totals first, so the second load replaces the first instead of adding rows.
        If TextBoxIDCli.Text <> "" Then
            CaricaCarrello()
        End If
        If ComboBox1.Text <> "" Then
            CaricaCarrello()
        End If
    End Sub

    ''' <summary>
    ''' Reads the Table04 row with ID 1. Its columns 2 to 7 become the captions of CheckBox7 to
    ''' CheckBox11 and CheckBox2, which NUOVORIEMPI then uses as filters on CampoA6. A blank value
    ''' or a missing row falls back to the labels "Dato01" to "Dato06".
    ''' </summary>
    Private Sub AssegnaDatiMerce()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim SQL As Object
        Dim cmd As OleDbCommand
        Dim dtr As OleDbDataReader
        Dim Conta As Integer

        ' The count comes first so that Read is reached only when the row exists.
        SQL = "SELECT count(*) FROM Table04 WHERE ID=" & 1 & ""
        cmd = New OleDbCommand(SQL, objConnection)
        dtr = cmd.ExecuteReader()
        dtr.Read()
        Conta = dtr(0)
        dtr.Close()

        If Conta > 0 Then

            SQL = "SELECT * FROM Table04 WHERE ID=" & 1 & ""
            Dim command As OleDbCommand = New OleDbCommand(SQL, objConnection)
            Dim dataReader As OleDbDataReader = command.ExecuteReader

            dataReader.Read()

            ' TrimStart and TrimEnd with " " strip only space characters, so "  Colore " becomes
            ' "Colore" and an all-space value becomes empty and gets the default label.
            CheckBox7.Text = dataReader(2).ToString.TrimStart(" ").TrimEnd(" ")
            If CheckBox7.Text = "" Then CheckBox7.Text = "Dato01"

            CheckBox8.Text = dataReader(3).ToString.TrimStart(" ").TrimEnd(" ")
            If CheckBox8.Text = "" Then CheckBox8.Text = "Dato02"

            CheckBox9.Text = dataReader(4).ToString.TrimStart(" ").TrimEnd(" ")
            If CheckBox9.Text = "" Then CheckBox9.Text = "Dato03"

            CheckBox10.Text = dataReader(5).ToString.TrimStart(" ").TrimEnd(" ")
            If CheckBox10.Text = "" Then CheckBox10.Text = "Dato04"

            CheckBox11.Text = dataReader(6).ToString.TrimStart(" ").TrimEnd(" ")
            If CheckBox11.Text = "" Then CheckBox11.Text = "Dato05"

            CheckBox2.Text = dataReader(7).ToString.TrimStart(" ").TrimEnd(" ")
            If CheckBox2.Text = "" Then CheckBox2.Text = "Dato06"

            dataReader.Close()

        Else
            CheckBox7.Text = "Dato01"
            CheckBox8.Text = "Dato02"
            CheckBox9.Text = "Dato03"
            CheckBox10.Text = "Dato04"
            CheckBox11.Text = "Dato05"
            CheckBox2.Text = "Dato06"
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Sets controlloDUE_ZERO to 1 only when exactly one Table19 row has CODICE '2.0'. No such row,
    ''' or more than one, gives 0. CaricaCarrello and RiempiListaProdotti choose their queries by
    ''' this flag.
    ''' </summary>
    Private Sub controllo2_0()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim SQL As Object
        Dim cmd As OleDbCommand
        Dim dtr As OleDbDataReader
        Dim Conta As Object

        SQL = "SELECT count(*) FROM Table19 WHERE CODICE='2.0'"
        cmd = New OleDbCommand(SQL, objConnection)
        dtr = cmd.ExecuteReader()
        dtr.Read()
        Conta = dtr(0)
        dtr.Close()

        ' Conta is declared As Object, so this comparison is made late-bound on the value the
        ' reader returned.
        If Conta = 1 Then
            controlloDUE_ZERO = 1
        Else
            controlloDUE_ZERO = 0
        End If


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

    ''' <summary>
    ''' Fills ComboBox1 with labels and ComboBox2 with the IDs in the same order, so one index names
    ''' the same customer in both. The label is RagioneSociale followed by "(Cognome Nome)"; for
    ''' example "Alfa", "B", "C" gives "Alfa (B C)", and an empty RagioneSociale gives just "B C".
    ''' </summary>
    Private Sub riempicomboclienti()
        ' Any error jumps to Err_, which shows a message, appends a line to Error.log in the
        ' startup folder and closes the reader and the connection; on success the code falls
        ' through Err_ with Err().Number equal to 0 and does nothing there.
        On Error GoTo Err_

        'Al reload della function svuoto la combo per evitare duplicazioni
        ComboBox1.Items.Clear()
        ComboBox2.Items.Clear()

        'Apro la connessione solo se non è già aperta
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim SQL As String
        Dim cmd As OleDbCommand
        Dim dtr As OleDbDataReader
        Dim i As Integer
        Dim Conta As Integer

        SQL = "SELECT count(*) FROM Anagrafica"
        cmd = New OleDbCommand(SQL, objConnection)
        dtr = cmd.ExecuteReader()
        dtr.Read()
        Conta = dtr(0)
        dtr.Close()

        If Conta > 0 Then


            SQL = "SELECT ID,RagioneSociale,Cognome,Nome FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome"
            cmd = New OleDbCommand(SQL, objConnection)
            dtr = cmd.ExecuteReader()
            ' The loop reads as many rows as the preceding count returned.
            For i = 0 To Conta - 1
                dtr.Read()
                If dtr(1).ToString <> "" Then
                    ComboBox1.Items.Add(dtr(1) & " (" & dtr(2) & " " & dtr(3) & ")")
                Else
                    ComboBox1.Items.Add(dtr(2) & " " & dtr(3))
                End If
                ComboBox2.Items.Add(dtr(0))
            Next i
            dtr.Close()

            ' Without a customer ID the first selection is taken from SelectionStart; with one,
            ' its index is looked up in ComboBox2 and copied to ComboBox1, which triggers the cart
            ' load. If no ID matches, both stay at -1.
            If TextBoxIDCli.Text = "" Then
                ComboBox1.SelectedIndex = ComboBox1.SelectionStart
            Else
                For i = 0 To ComboBox2.Items.Count - 1
                    If ComboBox2.Items(i).ToString = TextBoxIDCli.Text Then ComboBox2.SelectedIndex = i
                Next i
                ComboBox1.SelectedIndex = ComboBox2.SelectedIndex
            End If
        Else
            MsgBox("Nessun Cliente in Anagrafica!" & vbNewLine & "Il carrello non potrà essere realizzato.", MsgBoxStyle.Exclamation)
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

Err_:

        If Err().Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err().Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim LogPath As String = Application.StartupPath & "\Error.log"
            ' The date and time fields are written without zero padding, followed by the error
            ' number, Erl(), the form name and the error description.
            File.AppendAllText(LogPath, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            If dtr IsNot Nothing AndAlso Not dtr.IsClosed Then dtr.Close()
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' Keeps ComboBox2 on the same index so that CaricaCarrello reads the ID of the customer just
    ''' chosen.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ComboBox2.SelectedIndex = ComboBox1.SelectedIndex
        CaricaCarrello()
    End Sub

    ''' <summary>
    ''' Lists the customer's cart rows with Concluso=0 in DataGridView1 and computes the two totals.
    ''' Non-administrators skip rows whose flag in column 8 is "N". Rows flagged "S" are black, the
    ''' others blue, and rows with 0 available get a red background.
    ''' </summary>
    Private Sub CaricaCarrello()

        'Al reload della function svuoto l'elenco
        If Apertura = 1 Then Exit Sub
        CancProdottoSelezionato()
        DataGridView1.Rows.Clear()
        TextBox20.Text = "0,00"
        TextBox21.Text = "0,00"

        'Apro la connessione solo se non è già aperta
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim SQL As Object
        Dim cmd As OleDbCommand
        Dim dtr As OleDbDataReader
        Dim i As Integer
        Dim riga As Integer
        Dim IDPRODOTTO As Integer
        Dim Conta As Integer

        ' Needs a valid selection in ComboBox2; the ID is concatenated straight into the query
        ' text.
        SQL = "SELECT count(*) FROM Carrelli WHERE IDCliente=" & ComboBox2.Items(ComboBox2.SelectedIndex) & " AND Concluso=0"
        cmd = New OleDbCommand(SQL, objConnection)
        dtr = cmd.ExecuteReader()
        dtr.Read()
        Conta = dtr(0)
        dtr.Close()

        Dim TOTIVATO As Double = 0
        Dim TOTIMPON As Double = 0

        If Conta > 0 Then

            SQL = "SELECT * FROM Carrelli WHERE IDCliente=" & ComboBox2.Items(ComboBox2.SelectedIndex) & " AND Concluso=0"
            Dim command1 As OleDbCommand = New OleDbCommand(SQL, objConnection)
            Dim dataReader1 As OleDbDataReader = command1.ExecuteReader

            ' Skipped rows still use up one pass of the loop, so the count bounds the rows read,
            ' not the rows shown.
            For i = 0 To Conta - 1
                dataReader1.Read()

                'Se sono un utente visualizzo solo i Flaggati
                If Not (Principale.TextBox1.Text = "Amministratore") And dataReader1(8) = "N" Then
                    Continue For
                End If

                riga = DataGridView1.Rows.Add(1)

                IDPRODOTTO = dataReader1(2)

                DataGridView1(0, riga).Value = dataReader1(0)
                DataGridView1(1, riga).Value = dataReader1(3)
                DataGridView1(2, riga).Value = dataReader1(4)
                DataGridView1(3, riga).Value = dataReader1(5)
                DataGridView1(4, riga).Value = dataReader1(6)
                DataGridView1(5, riga).Value = dataReader1(7)
                DataGridView1(6, riga).Value = dataReader1(8)

                If DataGridView1(6, riga).Value = "S" Then
                    DataGridView1.Rows(riga).DefaultCellStyle.ForeColor = Color.Black
                Else
                    DataGridView1.Rows(riga).DefaultCellStyle.ForeColor = Color.Blue
                End If

                DataGridView1(7, riga).Value = dataReader1(9)


                ' Column 13 of the cart row holds the warehouse, and its value picks how grid
                ' column 8 is filled. Without the 2.0 flag it is the net of movements, for example
                ' CARICO 10 and SCARICO 4 give 6.
                If dataReader1(13).ToString <> "-1" And controlloDUE_ZERO = 0 Then
                    ' Without the stock table (Table19 '2.0') the stock is the goods' loads minus
                    ' unloads in the warehouse, as zCarrello reads it.
                    Dim command3 As New OleDbCommand("SELECT Sum(IIf(Tipologia='CARICO',Quantita,IIf(Tipologia='SCARICO',-Quantita,0))) FROM Movimenti WHERE Merce=? AND Magazzino2=?", objConnection)
                    command3.Parameters.AddWithValue("?", dataReader1(3))
                    command3.Parameters.AddWithValue("?", dataReader1(13))
                    DataGridView1(8, riga).Value = command3.ExecuteScalar()
                ElseIf dataReader1(13).ToString <> "-1" Then
                    SQL = "SELECT * FROM Table20 WHERE CampoN2=" & dataReader1(13) & " AND CODICE=?"
                    Dim command2 As OleDbCommand = New OleDbCommand(SQL, objConnection)
                    command2.Parameters.AddWithValue("?", dataReader1(3).ToString)
                    Dim dataReader2 As OleDbDataReader = command2.ExecuteReader
                    dataReader2.Read()
                    DataGridView1(8, riga).Value = dataReader2(25)
                    dataReader2.Close()
                Else
                    ' "-1" means no warehouse; the fixed 1 keeps such rows from turning red.
                    DataGridView1(8, riga).Value = 1
                End If

                If DataGridView1(8, riga).Value = 0 Then DataGridView1.Rows(riga).DefaultCellStyle.BackColor = Color.Red

                DataGridView1(9, riga).Value = dataReader1(11)
                DataGridView1(10, riga).Value = dataReader1(13)

                ' Column 11 keeps column 1 of the cart row, and column 0 keeps column 0.
                DataGridView1(11, riga).Value = dataReader1(1) 'Metto l'ID del Carrello

            Next i
            dataReader1.Close()

        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        For i = 0 To DataGridView1.RowCount - 1
            ' TOTIMPON adds column 4 times column 3 for every row and TOTIVATO only for rows
            ' flagged "S", rounding to 2 decimals after each addition. For example 2 × 3.50
            ' flagged S and 1 × 10.00 flagged N give 17.00 and 7.00. The "* 1" turns the cell
            ' object into a number before multiplying.
            TOTIMPON = Math.Round(TOTIMPON + (DataGridView1.Item(4, i).Value * 1) * DataGridView1.Item(3, i).Value, 2)
            If DataGridView1(6, i).Value = "S" Then
                TOTIVATO = Math.Round(TOTIVATO + (DataGridView1.Item(4, i).Value * 1) * DataGridView1.Item(3, i).Value, 2)
            End If
        Next

        ' Assigning the Double converts it with the current culture, so 17 shows as "17", not in
        ' the "0,00" form set at the start.
        TextBox20.Text = TOTIMPON
        TextBox21.Text = TOTIVATO

    End Sub

    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        RiempiListaProdotti()
    End Sub

    ''' <summary>
    ''' Clears the product grid, then fills it by the query variant that controlloDUE_ZERO selects.
    ''' </summary>
    Private Sub RiempiListaProdotti()
        CancProdottoSelezionato()
        DataGridView2.Rows.Clear()

        'Se sono sulla versione 2.0
        If controlloDUE_ZERO = 1 Then
            NUOVORIEMPI()
            'Se sono sulla versione vecchia
        Else
            VECCHIORIEMPI()
        End If

    End Sub

    ''' <summary>
    ''' Lists the Table20 goods of the warehouse chosen in ComboBox3 that have CampoN1 above 0. Each
    ''' checked box adds an AND clause with a ? placeholder. CheckBox2 and CheckBox7 to CheckBox11
    ''' all filter CampoA6, each with its own text, so checking several of them requires all to
    ''' match.
    ''' </summary>
    Private Sub NUOVORIEMPI()

        Dim SQL As Object
        Dim cmd As OleDbCommand
        Dim dtr As OleDbDataReader
        Dim i As Integer
        Dim Conta As Integer
        Dim SELECTALL As String
        Dim Q1 As String
        Dim Q2 As String
        Dim Q3 As String
        Dim Q4 As String
        Dim Q5 As String
        Dim Q6 As String
        Dim Q7 As String
        Dim Q8 As String
        Dim Q9 As String
        Dim Q10 As String
        Dim Q12 As String
        Dim conta2 As Integer = 0
        Dim command11 As OleDbCommand
        Dim dataReader11 As OleDbDataReader

        'Quando carico la lista gli do un valore nullo alle variabili Q1...
        Q1 = ""
        Q2 = ""
        Q3 = ""
        Q4 = ""
        Q5 = ""
        Q6 = ""
        Q7 = ""
        Q8 = ""
        Q9 = ""
        Q10 = ""
        Q12 = ""

        If CheckBox12.Checked Then Q12 = " AND CampoA1=? "

        If CheckBox1.Checked Then Q1 = " AND CampoA3 LIKE ? "
        If CheckBox2.Checked Then Q2 = " AND CampoA6 LIKE ? "
        If CheckBox3.Checked Then Q3 = " AND CampoA11 LIKE ? "
        If CheckBox4.Checked Then Q4 = " AND CampoA2 LIKE ? "
        If CheckBox5.Checked Then Q5 = " AND MultiBC LIKE ? "
        If CheckBox7.Checked Then Q6 = " AND CampoA6 LIKE ? "
        If CheckBox8.Checked Then Q7 = " AND CampoA6 LIKE ? "
        If CheckBox9.Checked Then Q8 = " AND CampoA6 LIKE ? "
        If CheckBox10.Checked Then Q9 = " AND CampoA6 LIKE ? "
        If CheckBox11.Checked Then Q10 = " AND CampoA6 LIKE ? "

        'Valori dei filtri nello stesso ordine della select filtrante
        Dim Valori As New List(Of String)
        If CheckBox1.Checked Then Valori.Add("%" & TextBox1.Text & "%")
        If CheckBox2.Checked Then Valori.Add("%" & TextBox2.Text & "%")
        If CheckBox3.Checked Then Valori.Add("%" & TextBox3.Text & "%")
        If CheckBox4.Checked Then Valori.Add("%" & TextBox4.Text & "%")
        If CheckBox5.Checked Then Valori.Add("%" & TextBox5.Text & "%")
        If CheckBox7.Checked Then Valori.Add("%" & TextBox11.Text & "%")
        If CheckBox8.Checked Then Valori.Add("%" & TextBox12.Text & "%")
        If CheckBox9.Checked Then Valori.Add("%" & TextBox13.Text & "%")
        If CheckBox10.Checked Then Valori.Add("%" & TextBox14.Text & "%")
        If CheckBox11.Checked Then Valori.Add("%" & TextBox15.Text & "%")
        If CheckBox12.Checked Then Valori.Add(TextBox22.Text)

        'Creo la select FILTRANTE
        SELECTALL = Q1 & Q2 & Q3 & Q4 & Q5 & Q6 & Q7 & Q8 & Q9 & Q10 & Q12

        'Apro la connessione solo se non è già aperta
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' The count and the select share the same WHERE clause and the same values, so the loop
        ' below reads exactly as many rows as were counted.
        SQL = "SELECT Count(*) FROM Table20 WHERE CampoN2=" & ComboBox3.Items(ComboBox3.SelectedIndex).ToString & " AND CampoN1>0 " & SELECTALL
        cmd = New OleDbCommand(SQL, objConnection)
        For Each Valore As String In Valori
            cmd.Parameters.AddWithValue("?", Valore)
        Next
        dtr = cmd.ExecuteReader()
        dtr.Read()
        Conta = dtr(0)
        dtr.Close()

        'Se trovo articoli allora popolo l'elenco
        If Conta > 0 Then

            SQL = "SELECT * FROM Table20 WHERE CampoN2=" & ComboBox3.Items(ComboBox3.SelectedIndex).ToString & " AND CampoN1>0 " & SELECTALL
            Dim command1 As OleDbCommand = New OleDbCommand(SQL, objConnection)
            For Each Valore As String In Valori
                command1.Parameters.AddWithValue("?", Valore)
            Next
            Dim dataReader1 As OleDbDataReader = command1.ExecuteReader
            For i = 0 To Conta - 1
                dataReader1.Read()

                ' The grid was emptied by RiempiListaProdotti, so the row just added is the one at
                ' index i.
                DataGridView2.Rows.Add(1)

                DataGridView2.Rows(i).Cells(0).Value = dataReader1(0)
                DataGridView2.Rows(i).Cells(1).Value = dataReader1(1)
                DataGridView2.Rows(i).Cells(2).Value = dataReader1(2)
                DataGridView2.Rows(i).Cells(4).Value = dataReader1(4)
                ' Column 3 gets a value only when column 46 differs from column 4; conta2 counts
                ' these rows, and the column is hidden after the loop when none differs.
                If dataReader1(4) <> dataReader1(46) Then
                    DataGridView2.Rows(i).Cells(3).Value = dataReader1(46)
                    conta2 = conta2 + 1
                End If
                DataGridView2.Rows(i).Cells(5).Value = dataReader1(12)
                DataGridView2.Rows(i).Cells(6).Value = dataReader1(22)
                DataGridView2.Rows(i).Cells(7).Value = dataReader1(23)
                ' Each listed product starts with the flag "S".
                DataGridView2.Rows(i).Cells(8).Value = "S"


                'Metto le altre informazioni non visibili ma necessarie
                SQL = "SELECT IVAConsigliata FROM Materiale WHERE Merce=" & dataReader1(1)
                command11 = New OleDbCommand(SQL, objConnection)
                dataReader11 = command11.ExecuteReader
                dataReader11.Read()

                DataGridView2.Rows(i).Cells(9).Value = dataReader11(0).ToString
                dataReader11.Close()


                DataGridView2.Rows(i).Cells(10).Value = dataReader1(25)


                ' Column 11 remembers the warehouse chosen in ComboBox3 for each row.
                DataGridView2.Rows(i).Cells(11).Value = ComboBox3.Items(ComboBox3.SelectedIndex).ToString

            Next i
            dataReader1.Close()

        End If

        'Chiudo la connessione
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If conta2 = 0 Then
            DataGridView2.Columns(3).Visible = False
        Else
            DataGridView2.Columns(3).Visible = True
        End If

        ' Shows the number of grid rows, for example "12 elementi visualizzati.".
        Label10.Text = DataGridView2.RowCount & " elementi visualizzati."

    End Sub

End Class
