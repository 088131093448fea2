' Fills the client statistics boxes of the work sheet form and moves a waiting client into the
' work lists, writing to a local Access database through OLE DB and, when enabled, to a network
' MySQL table. Each statistics helper reads CLIENTElista3, opens objConnection only if it is
' closed, and closes it again at the end. Most helpers run a count query before the detail query,
' so an empty result shows fixed text instead of failing on a read. Button2 runs InLavorazione,
' which adds the client to DataGridView1 and DataGridView4 and logs to Operazioni, then drops the
' client from DataGridView3 and, for a chosen product, calls scarica to record the unload. scarica
' pushes the change to the network through sincronizzaRete only while ModuloROL is 1, the value
' ControllaROL sets, and wininet reports a connection.
Imports System.IO.File
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports System.Net.Mail
Imports System.Net.NetworkInformation.Ping
Imports System.Security
Imports System.Web.Mail
Imports System.Data.SqlClient
Imports System.CodeDom.Compiler
Imports System.Runtime.InteropServices
Imports System.Math
Partial Public Class SchedaLavoro
    Inherits System.Windows.Forms.Form

    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView4 As System.Windows.Forms.DataGridView
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker

    ''' <summary>
    ''' Client whose statistics the helpers read and whom InLavorazione copies into DataGridView1
    ''' and DataGridView4. It is concatenated into SQL as quoted text for Servito and
    ''' StatisticheClienti, and as a bare number for Anagrafica.
    ''' </summary>
    Private CLIENTElista3 As Integer
    ''' <summary>
    ''' Client picked in the search list (DataGridView2), the one Button1 puts in the waiting list.
    ''' </summary>
    Private CLIENTElista2 As Integer
    Private aperta As Integer
    Private Avvio As Boolean
    ''' <summary>
    ''' The field initializer runs when the form is constructed, so Principale.TextBox5 must already
    ''' hold the database path then. Every method checks State before opening or closing, so a
    ''' nested call such as sincronizzaRete from scarica reuses the open connection.
    ''' </summary>
    Private objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' IDServizi, IDProdotti and IDOperatori run parallel to the items of ComboBox1, ComboBox2 and
    ''' ComboBox3: index i holds the ID of item i, and they are read with the combo's SelectedIndex.
    ''' A SelectedIndex of -1 is outside any of them.
    ''' </summary>
    Private IDServizi(0) As Integer
    Private IDProdotti(0) As Integer
    Private IDOperatori(0) As Integer
    ''' <summary>
    ''' StatoInternet holds the flags and Connessione the Boolean result of the last
    ''' InternetGetConnectedState call. Both are refreshed by ConnessioneInternet.
    ''' </summary>
    Private StatoInternet As Integer
    Private Connessione As Boolean
    ''' <summary>
    ''' IDRete is appended to "TAB" to name the network table, and NomeLocale picks this shop's rows
    ''' in it.
    ''' </summary>
    Private IDRete As String
    Private NomeLocale As String
    ''' <summary>
    ''' The network (ROL) database, the same server Seleziona Rete uses.
    ''' </summary>
    Private objConnection3 As New MySql.Data.MySqlClient.MySqlConnection("Data Source=" & Principale.TextBoxDominioMySql.Text & ";Database=" & Principale.TextBoxDataBaseMySql.Text & ";User=" & Principale.TextBoxUserMySql.Text & ";Password=" & Principale.TextBoxPassMySql.Text & ";Connect Timeout=30;")
    '-----------------------------------
    '---- VERIFICA CONNESSIONE ----
    '-----------------------------------
    Private Declare Function InternetGetConnectedState Lib "wininet.dll" (ByRef Description As Integer, ByVal ReservedValue As Integer) As Boolean
    ''' <summary>
    ''' 1 turns on the network sync in scarica. It is 0 until ControllaROL runs.
    ''' </summary>
    Private ModuloROL As Integer
    ''' <summary>
    ''' Shows in TextBox7 the client's total of nonzero Insoluto amounts in Servito, or "Nessun
    ''' Insoluto" when there are none.
    ''' </summary>
    Private Sub Insoluti()
        Dim Risposta As String = ""
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim sql As String = "SELECT count(*) FROM Servito WHERE IDCliente='" & CLIENTElista3 & "' AND Insoluto<>0"
        Dim cmd As New OleDbCommand(sql, objConnection)
        Dim reader As OleDbDataReader = cmd.ExecuteReader
        reader.Read()
        Dim CountRows As Integer = CInt(reader(0))
        reader.Close()
        ' The count guards the SUM, which gives no usable number when no rows match.
        If CountRows > 0 Then
            sql = "SELECT SUM(Insoluto) FROM Servito WHERE IDCliente='" & CLIENTElista3 & "' AND Insoluto<>0"
            Dim cmd1 As New OleDbCommand(sql, objConnection)
            Dim reader1 As OleDbDataReader = cmd1.ExecuteReader
            reader1.Read()
            Dim RispostaText As String = reader1(0).ToString
            ' Pads the sum's text to two decimals after a comma. "12,5" splits into two parts and
            ' its comma sits at Length-2, so "0" is added to give "12,50". "12," gets "00". Text
            ' with no comma, such as "12", gets ",00". The comma only appears where the culture
            ' formats numbers with a decimal comma.
            If UBound(Split(RispostaText, ",")) = 1 Then
                If RispostaText.LastIndexOf(",") = RispostaText.Length - 2 Then
                    Risposta = "0"
                ElseIf RispostaText.LastIndexOf(",") = RispostaText.Length - 1 Then
                    Risposta = "00"
                Else
                    Risposta = ""
                End If

            Else
                Risposta = ",00"
            End If
            TextBox7.Text = "€ " & RispostaText & Risposta
            reader1.Close()
        Else
            TextBox7.Text = "Nessun Insoluto"
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub
    ''' <summary>
    ''' Finds the operator with the highest total QTA for the client in StatisticheClienti and shows
    ''' "Cognome Nome N°total" in TextBox6. It shows "Nessuno" when the client has no operator rows
    ''' and "Operatore rimosso." when the winner is no longer in Dipendenti.
    ''' </summary>
    Private Sub OperatorePiuRichiesto()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim sql As String = "SELECT count(*) FROM (Select distinct(IDOperatore) FROM StatisticheClienti WHERE IDCliente='" & CLIENTElista3 & "' AND IDOperatore<>'')"
        Dim cmd As New OleDbCommand(sql, objConnection)
        Dim reader As OleDbDataReader = cmd.ExecuteReader
        reader.Read()
        Dim CountRows As Integer = CInt(reader(0))
        reader.Close()
        If CountRows > 0 Then
            ' Arrays get CountRows+1 slots, since VB takes the upper bound; only 0 to CountRows-1
            ' are filled. Ripetizioni holds the sums as text, and the comparison with Max converts
            ' them back to numbers.
            Dim vetID(CountRows) As String
            Dim Max, IdServ As Integer
            Dim Ripetizioni(CountRows) As String
            sql = "SELECT distinct(IDOperatore) FROM StatisticheClienti WHERE IDCliente='" & CLIENTElista3 & "' AND IDOperatore<>''"
            Dim cmd0 As New OleDbCommand(sql, objConnection)
            Dim reader0 As OleDbDataReader = cmd0.ExecuteReader
            ' The loop reads exactly CountRows rows from the distinct query, matching the count
            ' from the subquery above.
            For I = 0 To CountRows - 1
                reader0.Read()
                vetID(I) = reader0(0).ToString
                sql = "SELECT SUM(QTA) FROM StatisticheClienti WHERE IDCliente='" & CLIENTElista3 & "' AND IDOperatore=?"
                Dim cmdx As New OleDbCommand(sql, objConnection)
                cmdx.Parameters.AddWithValue("?", vetID(I))
                Dim readerx As OleDbDataReader = cmdx.ExecuteReader
                readerx.Read()
                Ripetizioni(I) = readerx(0)
                readerx.Close()
            Next
            reader0.Close()
            Max = 0
            IdServ = 0
            ' Only a strictly greater sum replaces the leader, so on a tie the first ID read wins.
            ' For example, sums 3, 5, 5 give IdServ 1 and Max 5. If every sum is 0 or less, index
            ' 0 is kept with Max 0.
            For I = 0 To CountRows - 1
                If Ripetizioni(I) > Max Then
                    Max = Ripetizioni(I)
                    IdServ = I
                End If
            Next
            Dim CountRows1 As Integer
            sql = "SELECT count(*) FROM Dipendenti WHERE ID=?"
            Dim cmd2 As New OleDbCommand(sql, objConnection)
            cmd2.Parameters.AddWithValue("?", vetID(IdServ))
            Dim reader2 As OleDbDataReader = cmd2.ExecuteReader
            reader2.Read()
            CountRows1 = CInt(reader2(0))
            reader2.Close()
            If CountRows1 > 0 Then
                sql = "SELECT Cognome,Nome FROM Dipendenti WHERE ID=?"
                Dim cmd1 As New OleDbCommand(sql, objConnection)
                cmd1.Parameters.AddWithValue("?", vetID(IdServ))
                Dim reader1 As OleDbDataReader = cmd1.ExecuteReader
                reader1.Read()
                TextBox6.Text = reader1(0).ToString & " " & reader1(1).ToString & " N°" & Max
                reader1.Close()
                reader0.Close()
            Else
                TextBox6.Text = "Operatore rimosso."
            End If
        Else
            TextBox6.Text = "Nessuno"
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub
    ''' <summary>
    ''' Same procedure as OperatorePiuRichiesto, applied to IDServizio. The winner's
    ''' Servizi.Descrizione and total go into TextBox4, with "Servizio rimosso." or "Nessuno" for
    ''' the missing cases.
    ''' </summary>
    Private Sub ServizioPiuRichiesto()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim sql As String = "SELECT count(*) FROM (Select distinct(IDServizio) FROM StatisticheClienti WHERE IDCliente='" & CLIENTElista3 & "' AND IDServizio<>'')"
        Dim cmd As New OleDbCommand(sql, objConnection)
        Dim reader As OleDbDataReader = cmd.ExecuteReader
        reader.Read()
        Dim CountRows As Integer = CInt(reader(0))
        reader.Close()
        If CountRows > 0 Then
            Dim vetID(CountRows) As String
            Dim Max, IdServ As Integer
            Dim Ripetizioni(CountRows) As String
            sql = "SELECT distinct(IDServizio) FROM StatisticheClienti WHERE IDCliente='" & CLIENTElista3 & "' AND IDServizio<>''"
            Dim cmd0 As New OleDbCommand(sql, objConnection)
            Dim reader0 As OleDbDataReader = cmd0.ExecuteReader
            For I = 0 To CountRows - 1
                reader0.Read()
                vetID(I) = reader0(0).ToString
                sql = "SELECT SUM(QTA) FROM StatisticheClienti WHERE IDCliente='" & CLIENTElista3 & "' AND IDServizio=?"
                Dim cmdx As New OleDbCommand(sql, objConnection)
                cmdx.Parameters.AddWithValue("?", vetID(I))
                Dim readerx As OleDbDataReader = cmdx.ExecuteReader
                readerx.Read()
                Ripetizioni(I) = readerx(0)
                readerx.Close()
            Next
            reader0.Close()
            Max = 0
            IdServ = 0
            For I = 0 To CountRows - 1
                If Ripetizioni(I) > Max Then
                    Max = Ripetizioni(I)
                    IdServ = I
                End If
            Next
            Dim CountRows1 As Integer
            sql = "SELECT count(*) FROM Servizi WHERE ID=?"
            Dim cmd2 As New OleDbCommand(sql, objConnection)
            cmd2.Parameters.AddWithValue("?", vetID(IdServ))
            Dim reader2 As OleDbDataReader = cmd2.ExecuteReader
            reader2.Read()
            CountRows1 = CInt(reader2(0))
            reader2.Close()
            If CountRows1 > 0 Then
                sql = "SELECT Descrizione FROM Servizi WHERE ID=?"
                Dim cmd1 As New OleDbCommand(sql, objConnection)
                cmd1.Parameters.AddWithValue("?", vetID(IdServ))
                Dim reader1 As OleDbDataReader = cmd1.ExecuteReader
                reader1.Read()
                TextBox4.Text = reader1(0).ToString & " N°" & Max
                reader1.Close()
                reader0.Close()
            Else
                TextBox4.Text = "Servizio rimosso."
            End If
        Else
            TextBox4.Text = "Nessuno"
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub
    ''' <summary>
    ''' Same ranking over IDProdotto. The winner's name from Merce goes into TextBox5, with
    ''' "Nessuno" when the client has no product rows.
    ''' </summary>
    Private Sub ProdottoPiuRichiesto()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim sql As String = "SELECT count(*) FROM (Select distinct(IDProdotto) FROM StatisticheClienti WHERE IDCliente='" & CLIENTElista3 & "' AND IDProdotto<>'')"
        Dim cmd As New OleDbCommand(sql, objConnection)
        Dim reader As OleDbDataReader = cmd.ExecuteReader
        reader.Read()
        Dim CountRows As Integer = CInt(reader(0))
        reader.Close()
        If CountRows > 0 Then
            Dim vetID(CountRows) As String
            Dim Max, IdServ As Integer
            Dim Ripetizioni(CountRows) As String
            sql = "SELECT distinct(IDProdotto) FROM StatisticheClienti WHERE IDCliente='" & CLIENTElista3 & "' AND IDProdotto<>''"
            Dim cmd0 As New OleDbCommand(sql, objConnection)
            Dim reader0 As OleDbDataReader = cmd0.ExecuteReader
            For I = 0 To CountRows - 1
                reader0.Read()
                vetID(I) = reader0(0).ToString
                sql = "SELECT SUM(QTA) FROM StatisticheClienti WHERE IDCliente='" & CLIENTElista3 & "' AND IDProdotto=?"
                Dim cmdx As New OleDbCommand(sql, objConnection)
                cmdx.Parameters.AddWithValue("?", vetID(I))
                Dim readerx As OleDbDataReader = cmdx.ExecuteReader
                readerx.Read()
                Ripetizioni(I) = readerx(0)
                readerx.Close()
            Next
            reader0.Close()
            Max = 0
            IdServ = 0
            For I = 0 To CountRows - 1
                If Ripetizioni(I) > Max Then
                    Max = Ripetizioni(I)
                    IdServ = I
                End If
            Next
            ' A product deleted from Merce shows "Prodotto rimosso." instead of failing on an empty read.
            sql = "SELECT Campo1,MultiBC FROM Merce WHERE ID=?"
            Dim cmd1 As New OleDbCommand(sql, objConnection)
            cmd1.Parameters.AddWithValue("?", vetID(IdServ))
            Dim reader1 As OleDbDataReader = cmd1.ExecuteReader
            If reader1.Read() Then
            ' Every occurrence of Campo1 is removed from MultiBC before it is appended, so the
            ' name is not shown twice.
            TextBox5.Text = reader1(0).ToString & " " & reader1(1).ToString.Replace(reader1(0).ToString, "") & " N°" & Max
            Else
                TextBox5.Text = "Prodotto rimosso."
            End If
            reader1.Close()
            reader0.Close()
        Else
            TextBox5.Text = "Nessuno"
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub
    ''' <summary>
    ''' Puts the client's Anagrafica.Data into TextBox2 as day/month/year without zero padding. An
    ''' unparsable value shows today's date instead. If the client is missing, TextBox2 is left as
    ''' it was.
    ''' </summary>
    Private Sub ClienteDal()
        Dim Data As DateTime
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim sql As String = "SELECT Count(*) FROM Anagrafica WHERE ID=" & CLIENTElista3
        Dim cmd As New OleDbCommand(sql, objConnection)
        Dim reader As OleDbDataReader = cmd.ExecuteReader
        reader.Read()
        Dim CountRows As Integer = CInt(reader(0))
        reader.Close()
        If CountRows > 0 Then
            sql = "SELECT Data FROM Anagrafica WHERE ID=" & CLIENTElista3
            Dim cmd1 As New OleDbCommand(sql, objConnection)
            Dim reader1 As OleDbDataReader = cmd1.ExecuteReader()
            reader1.Read()
            ' Only the first 10 characters, the date part of the stored text, are parsed, using
            ' the current culture.
            If DateTime.TryParse(reader1(0).ToString.Substring(0, 10), Data) Then
                TextBox2.Text = Data.Day & "/" & Data.Month & "/" & Data.Year
            Else
                TextBox2.Text = DateTime.Today.Day & "/" & DateTime.Today.Month & "/" & DateTime.Today.Year
            End If
            reader1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub
    ''' <summary>
    ''' Shows the client's most recent Servito date in TextBox3, or "Prima Volta" when the client
    ''' has no visits.
    ''' </summary>
    Private Sub UltimaVenuta()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim sql As String = "SELECT Count(*) FROM Servito WHERE IDCliente='" & CLIENTElista3 & "'"
        Dim cmd As New OleDbCommand(sql, objConnection)
        Dim reader As OleDbDataReader = cmd.ExecuteReader
        reader.Read()
        Dim CountRows As Integer = CInt(reader(0))
        reader.Close()
        If CountRows > 0 Then
            ' With descending order, the first row read is the latest visit. Its text is cut to
            ' the first 10 characters, dropping the time.
            sql = "SELECT Data FROM Servito WHERE IDCliente='" & CLIENTElista3 & "' ORDER BY Data Desc"
            Dim cmd1 As New OleDbCommand(sql, objConnection)
            Dim reader1 As OleDbDataReader = cmd1.ExecuteReader()
            reader1.Read()
            TextBox3.Text = reader1(0).ToString.Substring(0, 10)
            reader1.Close()
        Else
            TextBox3.Text = "Prima Volta"
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub


    Private Sub DataGridView3_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView3.CellContentClick

    End Sub

    Private Sub DataGridView2_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellContentClick

    End Sub

    ''' <summary>
    ''' A right click on a non-empty waiting list asks for confirmation, logs the removal in
    ''' Operazioni, removes the row and clears the statistics boxes. It acts on CurrentRow, the
    ''' selected row, not the row under the pointer.
    ''' </summary>
    Private Sub DataGridView3_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView3.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right And DataGridView3.Rows.Count > 0 Then
            If MsgBox("Rimuovere dalla lista " & DataGridView3.CurrentRow.Cells(1).Value.ToString & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                If objConnection.State = ConnectionState.Closed Then objConnection.Open()
                Dim Utente As String = Principale.TextBox6.Text
                ' Date and time are concatenated as text, and the time is Hour:Minute without
                ' padding, e.g. 9:5. The log text and the user go in as positional ? parameters,
                ' in the order they are added.
                Dim sql1 As Object = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "',?,?);"
                Dim cmd1 = New OleDbCommand(CStr(sql1), objConnection)
                cmd1.Parameters.AddWithValue("?", "Rimosso dall'attesa il cliente " & DataGridView3.Item(1, DataGridView3.CurrentRow.Index).Value.ToString)
                cmd1.Parameters.AddWithValue("?", Utente)
                Dim reader1 As OleDbDataAdapter = cmd1.ExecuteScalar
                If objConnection.State = ConnectionState.Open Then objConnection.Close()
                DataGridView3.Rows.RemoveAt(DataGridView3.CurrentRow.Index)
                TextBox2.Text = ""
                TextBox3.Text = ""
                TextBox4.Text = ""
                TextBox5.Text = ""
                TextBox6.Text = ""
                TextBox7.Text = ""
                TextBox8.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' InLavorazione runs first with the same checks, so the client is copied into the work lists
    ''' before the DataGridView3 row is removed here.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        InLavorazione()
        If TextBox8.Text <> "" And (ComboBox1.Text <> "Nessuno" Or ComboBox2.Text <> "Nessuno") And ComboBox3.Text <> "Nessuno" Then
            ' And binds tighter than Or. The test passes when stock shows "--" and no product is
            ' chosen, or when the stock box is anything but "0".
            If TextBox13.Text = "--" And ComboBox2.Text = "Nessuno" Or TextBox13.Text <> "0" Then
                DataGridView3.Rows.RemoveAt(DataGridView3.CurrentRow.Index)
                TextBox2.Text = ""
                TextBox3.Text = ""
                TextBox4.Text = ""
                TextBox5.Text = ""
                TextBox6.Text = ""
                TextBox7.Text = ""
                TextBox8.Text = ""
                ' scarica reads TextBox13 before it is decreased, writing stock-1 to Table20, and
                ' the box is then lowered to match. With "3" shown, Table20 gets 2 and the box
                ' shows 2. From "1" the box reaches "0" and the warning below fires.
                If ComboBox2.Text <> "Nessuno" Then
                    scarica()
                    TextBox13.Text = Int(TextBox13.Text) - 1
                End If
            End If
        End If
        If TextBox13.Text = "0" Then MsgBox("Prodotto esaurito!", MsgBoxStyle.Exclamation)
    End Sub
    Private Sub InLavorazione()
        ' Runs only when a client name is present, a service or a product is chosen, and an
        ' operator is chosen, with the same stock test as Button2_Click.
        If TextBox8.Text <> "" And (ComboBox1.Text <> "Nessuno" Or ComboBox2.Text <> "Nessuno") And ComboBox3.Text <> "Nessuno" Then
            If TextBox13.Text = "--" And ComboBox2.Text = "Nessuno" Or TextBox13.Text <> "0" Then
                ' Columns 0 to 7 hold client ID, name, then ID and text for the service, product
                ' and operator. sincronizzaCarico later reads the product ID from column 4.
                DataGridView1.Rows.Add(1)
                DataGridView1.Item(0, DataGridView1.RowCount - 1).Value = CLIENTElista3
                DataGridView1.Item(1, DataGridView1.RowCount - 1).Value = TextBox8.Text
                DataGridView1.Item(2, DataGridView1.RowCount - 1).Value = IDServizi(ComboBox1.SelectedIndex)
                DataGridView1.Item(3, DataGridView1.RowCount - 1).Value = ComboBox1.Text
                DataGridView1.Item(4, DataGridView1.RowCount - 1).Value = IDProdotti(ComboBox2.SelectedIndex)
                DataGridView1.Item(5, DataGridView1.RowCount - 1).Value = ComboBox2.Text
                DataGridView1.Item(6, DataGridView1.RowCount - 1).Value = IDOperatori(ComboBox3.SelectedIndex)
                DataGridView1.Item(7, DataGridView1.RowCount - 1).Value = ComboBox3.Text
                ' DataGridView4 lists each client once. A client already there returns early,
                ' after the DataGridView1 row has been added, so no log row is written for them.
                For I = 0 To DataGridView4.RowCount - 1
                    If CLIENTElista3 = DataGridView4.Item(0, I).Value Then
                        Exit Sub
                    End If
                Next I
                DataGridView4.Rows.Add(1)
                DataGridView4.Item(0, DataGridView4.RowCount - 1).Value = CLIENTElista3
                DataGridView4.Item(1, DataGridView4.RowCount - 1).Value = TextBox8.Text
                If objConnection.State = ConnectionState.Closed Then objConnection.Open()
                Dim Utente As String = Principale.TextBox6.Text
                Dim sql1 As Object = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "',?,?);"
                Dim cmd1 = New OleDbCommand(CStr(sql1), objConnection)
                cmd1.Parameters.AddWithValue("?", "Messo in lavorazione il cliente " & TextBox8.Text & " Servizio: " & ComboBox1.Text & " Prodotto: " & ComboBox2.Text & " Operatore: " & ComboBox3.Text)
                cmd1.Parameters.AddWithValue("?", Utente)
                Dim reader1 As OleDbDataAdapter = cmd1.ExecuteScalar
                If objConnection.State = ConnectionState.Open Then objConnection.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Records one unit unloaded from the chosen product in the local stock and, when ModuloROL is
    ''' 1, on the network.
    ''' </summary>
    Private Sub scarica()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' A SCARICO movement of quantity 1 between store 1 and store 1, dated from
        ' DateTimePicker1.
        Dim sql1 As Object = "INSERT INTO Movimenti (Merce,Data,Tipologia,Quantita,Magazzino1,Magazzino2) VALUES ('" & IDProdotti(ComboBox2.SelectedIndex) & "','" & DateTimePicker1.Value.Date & _
                        "','" & "SCARICO" & "','" & 1 & "','" & 1 & "','" & 1 & "')"
        Dim cmd1 = New OleDbCommand(CStr(sql1), objConnection)
        Dim reader1 As OleDbDataAdapter = cmd1.ExecuteScalar

        ' CampoN1 is set to an absolute value, TextBox13 minus one, not decremented in SQL, so
        ' TextBox13 must hold the current stock for CODICE with CampoN2 = 1.
        sql1 = "UPDATE Table20 SET CampoN1=" & Int(TextBox13.Text) - 1 & "" & " WHERE CODICE='" & IDProdotti(ComboBox2.SelectedIndex) & "' AND CampoN2=" & 1 & ""
        Dim cmd2 = New OleDbCommand(CStr(sql1), objConnection)
        Dim reader2 As OleDbDataAdapter = cmd2.ExecuteScalar
        ' Online sync happens only when ModuloROL is 1. The local insert and update above have
        ' already run whatever the outcome. With no connection the form closes once the current
        ' handler ends.
        ' An empty IDRete skips the sync without any message.
        If ModuloROL = 1 Then
            ConnessioneInternet()
            ' Values 1 and 2 of the wininet flags are modem and LAN connections; either one counts
            ' as online here.
            If Connessione = True And (StatoInternet And 3) <> 0 Then
                If IDRete <> "" Then
                    sincronizzaScarico()
                End If
            Else
                MsgBox("Nessuna connessione Internet!" & vbCr & "La merce sarà caricata solamente in locale.", MsgBoxStyle.Critical)
                Me.BeginInvoke(New System.Windows.Forms.MethodInvoker(AddressOf Me.Close))
            End If
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub
    ''' <summary>
    ''' InternetGetConnectedState fills flags through its ByRef argument, and both results are kept
    ''' for scarica.
    ''' </summary>
    Private Sub ConnessioneInternet()
        'Connessione
        Dim flags As Integer
        Connessione = InternetGetConnectedState(flags, 0&)
        StatoInternet = flags
    End Sub

    ''' <summary>
    ''' Sets ModuloROL as the other stock forms do: 1 only when exactly one ROL licence row matches
    ''' this installation's Sblocco code.
    ''' </summary>
    Private Sub ControllaROL()
        ' With Resume Next, any failed step leaves row at its default 0, so ModuloROL ends at 0 on
        ' any error.
        On Error Resume Next
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Sbl As String
        Dim cmdSbl As New OleDbCommand("SELECT Sblocco FROM DatiSoftware WHERE ID=0", objConnection)
        Dim readerSbl As OleDbDataReader = cmdSbl.ExecuteReader
        readerSbl.Read()
        Sbl = readerSbl(0)
        readerSbl.Close()

        Dim row As Integer
        ' The filter takes the Sblocco value with a fixed suffix appended, and the count must be
        ' exactly 1.
        Dim cmdSb As New OleDbCommand("SELECT Count(*) FROM Table19 WHERE (CODICE='ROL' AND CampoA2='B') and Note2=?", objConnection)
        cmdSb.Parameters.AddWithValue("?", Sbl & "MMS")
        Dim readerSb As OleDbDataReader = cmdSb.ExecuteReader
        readerSb.Read()
        row = readerSb(0)
        readerSb.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If row = 1 Then
            ModuloROL = 1
        Else
            ModuloROL = 0
        End If
    End Sub

    ''' <summary>
    ''' The product picked in ComboBox2 has left the local stock: one less on the network.
    ''' </summary>
    Private Sub sincronizzaScarico()
        sincronizzaRete(IDProdotti(ComboBox2.SelectedIndex), -1)
    End Sub

    ''' <summary>
    ''' The product of the row removed from DataGridView1 is back in the local stock: one more on
    ''' the network.
    ''' </summary>
    Private Sub sincronizzaCarico()
        ' Column 4 holds the IDProdotti value that InLavorazione stored for that row.
        sincronizzaRete(DataGridView1.Item(4, DataGridView1.CurrentRow.Index).Value, 1)
    End Sub

    ''' <summary>
    ''' Moves by Delta this shop's row of the item in the network table TAB + IDRete, adding the
    ''' row when it is missing, as the stock forms do. objConnection is left as the caller has it.
    ''' </summary>
    Private Sub sincronizzaRete(ByVal IDMerce As Object, ByVal Delta As Integer)
        ' Reads the barcode and description of the item from Merce. IDMerce must convert to an
        ' integer, and the item must exist for the reads to succeed.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim cmd As New OleDbCommand("SELECT CODBAR,Campo1 FROM Merce WHERE ID=?", objConnection)
        cmd.Parameters.AddWithValue("?", CInt(IDMerce))
        Dim rd As OleDbDataReader = cmd.ExecuteReader
        rd.Read()
        Dim CodBar As String = rd(0).ToString
        Dim Desc As String = rd(1).ToString
        rd.Close()

        If objConnection3.State = ConnectionState.Closed Then objConnection3.Open()
        ' The table name is built by concatenation because MySQL cannot take it as a parameter.
        ' The shop's row is keyed by CodBar and NomeLocale.
        Dim cmd3 As New MySql.Data.MySqlClient.MySqlCommand("SELECT count(*) FROM `TAB" & IDRete & "` WHERE `CodBar`=@CodBar AND `NomeLocale`=@NomeLocale", objConnection3)
        cmd3.Parameters.AddWithValue("@CodBar", CodBar)
        cmd3.Parameters.AddWithValue("@NomeLocale", NomeLocale)
        ' An existing row has Delta added to Qt, so Qt 5 with Delta -1 becomes 4. A missing row is
        ' inserted with Qt equal to Delta, so a first unload creates it at -1.
        If CInt(cmd3.ExecuteScalar()) > 0 Then
            cmd3 = New MySql.Data.MySqlClient.MySqlCommand("UPDATE `TAB" & IDRete & "` SET `Qt`=`Qt`+@Qt, `Data`=@Data WHERE `CodBar`=@CodBar AND `NomeLocale`=@NomeLocale", objConnection3)
        Else
            cmd3 = New MySql.Data.MySqlClient.MySqlCommand("INSERT INTO `TAB" & IDRete & "` (`ID`, `Qt`, `CodBar`, `Desc`, `NomeLocale`, `Data`) VALUES (NULL,@Qt,@CodBar,@Desc,@NomeLocale,@Data)", objConnection3)
            cmd3.Parameters.AddWithValue("@Desc", Desc)
        End If
        ' Shared parameters are added after the command is chosen so one set serves both. Only the
        ' INSERT needs @Desc.
        cmd3.Parameters.AddWithValue("@Qt", Delta)
        cmd3.Parameters.AddWithValue("@CodBar", CodBar)
        cmd3.Parameters.AddWithValue("@NomeLocale", NomeLocale)
        cmd3.Parameters.AddWithValue("@Data", Date.Today)
        cmd3.ExecuteNonQuery()
        ' Only the MySQL connection is closed here. objConnection, opened above if needed, is
        ' closed by the caller.
        If objConnection3.State = ConnectionState.Open Then objConnection3.Close()
    End Sub

End Class
