' Runs the service queue on this form and builds the receipt for the client being served.
' DataGridView4 lists waiting clients and DataGridView1 lists each client's pending service and
' product lines. Button3 takes the selected client, fills DataGridView5 through
' PreparaScontrinoServizi and logs the action in Operazioni. ServitoOccupato then blocks serving a
' second client until a line is removed. Right-clicking removes a line, records a CARICO movement
' for its product, and drops the client from the queue once none of their lines remain. Each
' database step opens the shared objConnection if it is closed and closes it when done.
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports IMAPI_CDBurner
Imports System.Web
Imports MySql.Data.MySqlClient
Imports Microsoft.Office.Interop.Excel

Partial Public Class SchedaLavoro
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ID of the client being served, copied from column 0 of DataGridView4 in Button3_Click.
    ''' PreparaScontrinoServizi and sistema_temp use it as the IDCliente filter.
    ''' </summary>
    Dim ClienteServito As Integer
    Dim IVA As Integer
    Dim SCONTO As Integer
    ''' <summary>
    ''' 1 while a client is being served, 0 otherwise. Button3_Click refuses a new client while it
    ''' is 1, and removing any line in DataGridView1_MouseDown resets it to 0.
    ''' </summary>
    Dim ServitoOccupato As Integer

    ''' <summary>
    ''' TextBox9 shows the served client's name. TextBox11 receives the receipt subtotal, TextBox12
    ''' is subtracted from it, and TextBox10 shows the result with IVA added. DataGridView5 and
    ''' DataGridView6 are the receipt grids that Totali adds up.
    ''' </summary>
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView5 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView6 As System.Windows.Forms.DataGridView
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Puts back one unit of the product whose ID is in column 4 of the current DataGridView1 row.
    ''' It inserts a Movimenti row with Tipologia CARICO, dated from DateTimePicker1, with Quantita,
    ''' Magazzino1 and Magazzino2 set to 1. It then reads CampoN1 from Table20 for that CODICE with
    ''' CampoN2=1 and writes back that value plus one.
    ''' </summary>
    Private Sub carica()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim strinsert As String
        Dim Commandinsert As OleDbCommand
        Dim DataAdapterinsert As OleDbDataAdapter
        Dim Commandcarico As OleDbCommand
        Dim Reader As OleDbDataReader
        Dim DataAdaptercarico As OleDbDataAdapter
        Dim quantitacarico
        Dim OraCarico As Date
        OraCarico = Date.Today.Date
        OraCarico = DateTimePicker1.Value.Date
        strinsert = "INSERT INTO Movimenti (Merce,Data,Tipologia,Quantita,Magazzino1,Magazzino2) VALUES (?,'" & OraCarico & "','CARICO','" & 1 & "','" & 1 & "','" & 1 & "')"
        Commandinsert = New OleDbCommand(strinsert, objConnection)
        Commandinsert.Parameters.AddWithValue("?", Convert.ToString(DataGridView1.Item(4, DataGridView1.CurrentRow.Index).Value))
        DataAdapterinsert = Commandinsert.ExecuteScalar
        strinsert = "SELECT CampoN1 FROM Table20 WHERE CODICE=? AND CampoN2=1"
        Commandcarico = New OleDbCommand(strinsert, objConnection)
        Commandcarico.Parameters.AddWithValue("?", Convert.ToString(DataGridView1.Item(4, DataGridView1.CurrentRow.Index).Value))
        Reader = Commandcarico.ExecuteReader()
        ' A matching Table20 row must exist, because Item(0) is read whether or not Read found
        ' one.
        Reader.Read()
        quantitacarico = Reader.Item(0)
        Reader.Close()
        strinsert = "UPDATE Table20 SET CampoN1=?"
        strinsert = strinsert & " WHERE CODICE=? AND CampoN2=" & 1 & ""
        Commandcarico = New OleDbCommand(strinsert, objConnection)
        Commandcarico.Parameters.AddWithValue("?", quantitacarico + 1)
        Commandcarico.Parameters.AddWithValue("?", Convert.ToString(DataGridView1.Item(4, DataGridView1.CurrentRow.Index).Value))
        DataAdaptercarico = Commandcarico.ExecuteScalar
        ' The online copy of the load is sent only when ModuloROL is 1, Connessione is True and
        ' bit 0 or bit 1 of StatoInternet is set.
        If ModuloROL = 1 Then
            ConnessioneInternet()
            ' Without a qualifying connection the form is closed once the current handler ends. The
            ' local load has already been written, as the message says.
            If Connessione = True And (StatoInternet And 3) <> 0 Then
                ' The online copy also needs a non-empty IDRete. With an empty IDRete nothing is
                ' sent and no message is shown.
                If IDRete <> "" Then
                    sincronizzaCarico()
                End If
            Else
                MsgBox("Nessuna connessione Internet!" & vbCr & "La merce sarà caricata solamente in locale.", MsgBoxStyle.Critical)
                Me.BeginInvoke(New System.Windows.Forms.MethodInvoker(AddressOf Me.Close))
            End If
        End If
        ' The caller, DataGridView1_MouseDown, opens the connection again for its own log insert.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    Private Sub DataGridView1_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick

    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    ''' <summary>
    ''' Acts on DataGridView1.CurrentRow, not on the row under the mouse, and only for a right click
    ''' on a grid that has rows.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right And DataGridView1.Rows.Count > 0 Then
            Dim Commandinsert As OleDbCommand
            Dim DataAdapterinsert As OleDbDataAdapter
            Dim strinsert As String
            Dim testoo As String
            ' The confirmation shows cells 1, 3, 5 and 7 of the current row: client, service,
            ' product and operator.
            If MsgBox("Rimuovere dalla lista:" & vbCr & " CLIENTE : " & DataGridView1.CurrentRow.Cells.Item(1).Value.ToString & vbCr & " SERVIZIO : " & DataGridView1.CurrentRow.Cells.Item(3).Value.ToString & vbCr & " PRODOTTO : " & DataGridView1.CurrentRow.Cells.Item(5).Value.ToString & vbCr & " OPERATORE : " & DataGridView1.CurrentRow.Cells.Item(7).Value.ToString & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' When the removed line's product matches the product selected in ComboBox2 and
                ' that ID is non-zero, TextBox13 is raised by one. Its text must parse as a number
                ' for Int to succeed.
                If IDProdotti(ComboBox2.SelectedIndex) = DataGridView1.Item(4, DataGridView1.CurrentRow.Index).Value And IDProdotti(ComboBox2.SelectedIndex) <> 0 Then
                    TextBox13.Text = Int(TextBox13.Text) + 1
                End If

                ' Lines whose product column reads "Nessuno" carry no product, so no stock
                ' movement is written for them.
                If DataGridView1.Item(5, DataGridView1.CurrentRow.Index).Value.ToString <> "Nessuno" Then
                    carica()
                End If

                ' This must run before the RemoveAt at the end, because it reads the current row
                ' and skips that row when it looks for other lines of the same client.
                controllorimozioneservito()
                ServitoOccupato = 0


                If objConnection.State = ConnectionState.Closed Then
                    objConnection.Open()
                End If

                testoo = Principale.TextBox6.Text

                ' The hour and minute are joined without zero padding, so 9:05 is stored as "9:5".
                strinsert = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "',?,?);"

                Commandinsert = New OleDbCommand(strinsert, objConnection)
                Commandinsert.Parameters.AddWithValue("?", "Rimosso dalla lista lavorazioni il cliente " & DataGridView1.Item(1, DataGridView1.CurrentRow.Index).Value.ToString _
                & " Servizio: " & DataGridView1.Item(3, DataGridView1.CurrentRow.Index).Value.ToString & " Prodotto: " & DataGridView1.Item(5, DataGridView1.CurrentRow.Index).Value.ToString _
                & " Operatore: " & DataGridView1.Item(7, DataGridView1.CurrentRow.Index).Value.ToString)
                Commandinsert.Parameters.AddWithValue("?", testoo)
                DataAdapterinsert = Commandinsert.ExecuteScalar

                If objConnection.State = ConnectionState.Open Then
                    objConnection.Close()
                End If

                ' The row is removed last, because the log text above still reads its cells.
                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes the current row's client (column 0) from DataGridView4 when no other DataGridView1
    ''' row carries the same client ID. Matching queue rows are first flagged in t and then removed
    ''' from the last index down, so each removal leaves the indexes still to be visited unchanged.
    ''' Example: with 3 queue rows and matches at 0 and 2, index 2 is removed first and then index
    ''' 0.
    ''' </summary>
    Private Sub controllorimozioneservito()
        Dim k As Integer
        Dim g As Integer
        Dim righe As Integer
        Dim righe2 As Integer
        righe = DataGridView1.RowCount
        righe2 = DataGridView4.RowCount
        g = DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value
        k = 0
        For i = 0 To righe - 1

            If i <> DataGridView1.CurrentRow.Index And g = DataGridView1.Item(0, i).Value Then
                k = 1
            End If
        Next
        If k = 0 Then
            ' With an empty DataGridView4 the array has upper bound -1, so it is empty and the
            ' loops below do nothing.
            Dim t(righe2 - 1) As Integer
            For i = 0 To righe2 - 1
                t(i) = 0
            Next
            For i = 0 To righe2 - 1
                If DataGridView4.Item(0, i).Value = g Then
                    t(i) = 1
                End If
            Next
            For i = 0 To righe2 - 1
                If t(righe2 - 1 - i) <> 0 Then
                    DataGridView4.Rows.RemoveAt(righe2 - 1 - i)
                End If
            Next
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        CaricaClienti()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Nothing can be served from an empty queue, and CurrentRow is used only after this check.
        If DataGridView4.RowCount > 0 Then
            Dim Commandinsert As OleDbCommand
            Dim DataAdapterinsert As OleDbDataAdapter
            Dim strinsert As String
            Dim testoo As String

            If ServitoOccupato = 0 Then

                ' The receipt grids are cleared so that lines from a previous client cannot be
                ' added to this one.
                DataGridView5.Rows.Clear()
                DataGridView6.Rows.Clear()
                ' ClienteServito must be set before SERVITO, because PreparaScontrinoServizi
                ' passes it as the IDCliente parameter.
                ClienteServito = DataGridView4.Item(0, DataGridView4.CurrentRow.Index).Value
                SERVITO()
                ServitoOccupato = 1
                If objConnection.State = ConnectionState.Closed Then
                    objConnection.Open()
                End If

                testoo = Principale.TextBox6.Text

                strinsert = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "',?,?);"

                Commandinsert = New OleDbCommand(strinsert, objConnection)
                Commandinsert.Parameters.AddWithValue("?", "Servito il cliente " & DataGridView4.Item(1, DataGridView4.CurrentRow.Index).Value.ToString)
                Commandinsert.Parameters.AddWithValue("?", testoo)
                DataAdapterinsert = Commandinsert.ExecuteScalar

                If objConnection.State = ConnectionState.Open Then
                    objConnection.Close()
                End If
            Else
                ' The message names the waiting client from TextBox9, which SERVITO filled.
                MsgBox("Prima di poter servite il cliente " & DataGridView4.Item(1, DataGridView4.CurrentRow.Index).Value.ToString & vbCr & "si deve servire il cliente " & TextBox9.Text & "già in attesa.", MsgBoxStyle.Exclamation)
            End If
        Else
            MsgBox("Nessun Cliente in lista!", MsgBoxStyle.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Shows the selected queue client's name, then builds the receipt from that same current row.
    ''' </summary>
    Private Sub SERVITO()
        TextBox9.Text = DataGridView4.Item(1, DataGridView4.CurrentRow.Index).Value.ToString
        PreparaScontrino()
    End Sub

    ''' <summary>
    ''' Service lines go to DataGridView5 first, then product lines.
    ''' </summary>
    Private Sub PreparaScontrino()

        PreparaScontrinoServizi()
        PreparaScontrinoProdotti()
    End Sub

    ''' <summary>
    ''' Sets TEMP back to 0 on every ABBControlS and ABBControlP row of ClienteServito. This clears
    ''' the per-use counts that PreparaScontrinoServizi adds to TEMP while it builds a receipt.
    ''' </summary>
    Private Sub sistema_temp()
        Dim StrSQL As String = ""
        Dim ThisCommand As OleDbCommand
        Dim ThisDataAdapter As OleDbDataAdapter
        Dim ThisCommand2 As OleDbCommand
        Dim ThisDataAdapter2 As OleDbDataAdapter

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        StrSQL = "UPDATE ABBControlS SET TEMP=0 WHERE IDCliente=" & ClienteServito
        ThisCommand = New OleDbCommand(StrSQL, objConnection)
        ThisDataAdapter = ThisCommand.ExecuteScalar

        StrSQL = "UPDATE ABBControlP SET TEMP=0 WHERE IDCliente=" & ClienteServito
        ThisCommand2 = New OleDbCommand(StrSQL, objConnection)
        ThisDataAdapter2 = ThisCommand2.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Adds column 3 of every row in both receipt grids whose column 1 is False, writes the
    ''' subtotal to TextBox11, subtracts TextBox12, and adds IVA percent unless CheckBox4 is
    ''' checked. Example: subtotal 100, TextBox12 10, IVA 22 gives 90 + 19,8 = 109,8, shown as
    ''' "109,80".
    ''' </summary>
    Private Sub Totali()
        Dim i As Integer

        Dim sss As Double
        Dim nnnn As String
        Dim prov As String
        Dim centesimiprov As String

        Dim provIVA As Double
        Dim valoreIVA As Double

        Dim Numeror As Integer
        Dim Numeror2 As Integer


        Numeror = DataGridView5.RowCount
        Numeror2 = DataGridView6.RowCount

        sss = 0
        centesimiprov = ""
        For i = 0 To Numeror - 1
            If DataGridView5.Item(1, i).Value = False Then
                sss = sss + DataGridView5.Item(3, i).Value
            End If
        Next
        For i = 0 To Numeror2 - 1
            If DataGridView6.Item(1, i).Value = False Then
                sss = sss + DataGridView6.Item(3, i).Value
            End If
        Next
        ' The number becomes text in the current culture, and the padding below expects a comma as
        ' the decimal separator.
        prov = sss

        ' Pads to two decimals. "12,5" has its comma at Length-2 and gets "0". "12" has no comma
        ' and gets ",00". Two or more decimals, such as "12,55", are left unchanged.
        If UBound(Split(prov, ",")) = 1 Then
            If prov.LastIndexOf(",") = prov.Length - 2 Then
                centesimiprov = "0"
            ElseIf prov.LastIndexOf(",") = prov.Length - 1 Then
                centesimiprov = "00"
            Else
                centesimiprov = ""
            End If
        Else
            centesimiprov = ",00"
        End If

        TextBox11.Text = prov & centesimiprov

        ' Multiplying the text by 1 turns it back into a number, so TextBox12 must hold a numeric
        ' value.
        provIVA = (TextBox11.Text * 1) - (TextBox12.Text * 1)
        valoreIVA = 0
        If CheckBox4.Checked = False Then
            valoreIVA = provIVA / 100 * IVA
        End If

        nnnn = provIVA + valoreIVA
        If UBound(Split(nnnn, ",")) = 1 Then
            If nnnn.LastIndexOf(",") = nnnn.Length - 2 Then
                centesimiprov = "0"
            ElseIf nnnn.LastIndexOf(",") = nnnn.Length - 1 Then
                centesimiprov = "00"
            Else
                centesimiprov = ""
            End If
        Else
            centesimiprov = ",00"
        End If
        TextBox10.Text = nnnn & centesimiprov

    End Sub

    ''' <summary>
    ''' For each DataGridView1 line of the selected queue client whose service ID (column 2) is
    ''' non-zero, adds a DataGridView5 row. That row holds the service ID in column 0, line columns
    ''' 3 and 6 in columns 2 and 4, and the price after any ABBControlS discount in column 3.
    ''' </summary>
    Private Sub PreparaScontrinoServizi()
        Dim Numeror As Integer
        Dim contafiedi As String
        Dim Scontofiedi As Integer
        Dim rsControllo2 As OleDbCommand
        Dim rsScontrino2 As OleDbCommand
        Dim rsreader2 As OleDbDataReader
        Dim risultato As Object
        Dim i As Integer
        Dim Commandup As OleDbCommand
        Dim DataAdapterup As OleDbDataAdapter
        Dim percsconto As String
        Dim resto As String
        Dim dataoggi As String
        Dim rs As OleDbCommand
        Dim rs2 As OleDbDataReader
        Dim rsn As OleDbCommand
        Dim rs2n As OleDbDataReader
        Dim QTAPresenti As Integer

        contafiedi = ""
        Numeror = DataGridView1.RowCount

        Scontofiedi = 0

        If Numeror > 0 Then
            For i = 0 To Numeror - 1
                ' The client is matched against DataGridView4's current row, not against
                ' ClienteServito. In Button3_Click both hold the same ID.
                If DataGridView1.Item(0, i).Value = DataGridView4.Item(0, DataGridView4.CurrentRow.Index).Value And DataGridView1.Item(2, i).Value <> 0 Then
                    DataGridView5.Rows.Add(1)
                    DataGridView5.Item(0, DataGridView5.RowCount - 1).Value = DataGridView1.Item(2, i).Value
                    DataGridView5.Item(2, DataGridView5.RowCount - 1).Value = DataGridView1.Item(3, i).Value
                    DataGridView5.Item(4, DataGridView5.RowCount - 1).Value = DataGridView1.Item(6, i).Value

                    If objConnection.State = ConnectionState.Closed Then
                        objConnection.Open()
                    End If

                    ' Built as month/day/year for the Access # date literal, so day 7 of month 3
                    ' becomes "3/7/" followed by the year.
                    dataoggi = Date.Today.Month & "/" & Date.Today.Day & "/" & Date.Today.Year
                    ' Counts active entries for this service and client: a QUANTITA entry counts
                    ' while USATO+TEMP is below QTA, and a DURATA entry counts while Data2 is
                    ' after today.
                    contafiedi = "SELECT Count(*) FROM ABBControlS WHERE (IDServizio=? AND IDCliente=?) AND (((USATO+TEMP)<QTA AND TIPO='QUANTITA') OR (Data2>#" & dataoggi & "# AND TIPO='DURATA'))"
                    rsn = New OleDbCommand(contafiedi, objConnection)
                    rsn.Parameters.AddWithValue("?", DataGridView5.Item(0, DataGridView5.RowCount - 1).Value)
                    rsn.Parameters.AddWithValue("?", ClienteServito)
                    rs2n = rsn.ExecuteReader
                    rs2n.Read()
                    risultato = rs2n.Item(0)
                    rs2n.Close()


                    Scontofiedi = 0
                    ' Only the first active entry returned is read and applied.
                    If risultato > 0 Then
                        contafiedi = "SELECT * FROM ABBControlS WHERE (IDServizio=? AND IDCliente=?) AND (((USATO+TEMP)<QTA AND TIPO='QUANTITA') OR (Data2>#" & dataoggi & "# AND TIPO='DURATA'))"
                        rsControllo2 = New OleDbCommand(contafiedi, objConnection)
                        rsControllo2.Parameters.AddWithValue("?", DataGridView5.Item(0, DataGridView5.RowCount - 1).Value)
                        rsControllo2.Parameters.AddWithValue("?", ClienteServito)
                        rsreader2 = rsControllo2.ExecuteReader
                        rsreader2.Read()
                        Select Case rsreader2.Item(5)
                            Case "DURATA"
                            ' A QUANTITA entry reserves one use by raising TEMP, so a later line
                            ' for the same service sees one fewer free use. Example: QTA 5, USATO
                            ' 3, TEMP 1 gives 4 < 5, so this line qualifies and TEMP becomes 2.
                            ' The next line then has 3+2=5, which is not below 5, and gets no
                            ' discount.
                            Case "QUANTITA"
                                contafiedi = "UPDATE ABBControlS SET TEMP=? WHERE ID=?"
                                Commandup = New OleDbCommand(contafiedi, objConnection)
                                Commandup.Parameters.AddWithValue("?", rsreader2.Item(12) + 1)
                                Commandup.Parameters.AddWithValue("?", rsreader2.Item(0))
                                DataAdapterup = Commandup.ExecuteScalar
                        End Select

                        ' ABBONAMENTO makes the service free (100 percent), and SCONTO takes its
                        ' percentage from column 10. Any other value leaves the discount at 0.
                        Select Case rsreader2.Item(9)
                            Case "ABBONAMENTO"
                                Scontofiedi = 100
                            Case "SCONTO"
                                Scontofiedi = rsreader2.Item(10)
                        End Select

                        rsreader2.Close()
                    End If

                    If objConnection.State = ConnectionState.Closed Then
                        objConnection.Open()
                    End If

                    contafiedi = "SELECT Count(*) FROM Servizi WHERE ID=?"
                    rs = New OleDbCommand(contafiedi, objConnection)
                    rs.Parameters.AddWithValue("?", DataGridView5.Item(0, DataGridView5.RowCount - 1).Value)
                    rs2 = rs.ExecuteReader
                    rs2.Read()
                    QTAPresenti = rs2.Item(0)
                    rs2.Close()

                    ' A service ID missing from Servizi is priced "0,00" instead of being looked
                    ' up.
                    If QTAPresenti > 0 Then
                        contafiedi = "SELECT prezzo FROM Servizi WHERE ID=?"
                        rsScontrino2 = New OleDbCommand(contafiedi, objConnection)
                        rsScontrino2.Parameters.AddWithValue("?", DataGridView5.Item(0, DataGridView5.RowCount - 1).Value)
                        rsreader2 = rsScontrino2.ExecuteReader
                        rsreader2.Read()
                        resto = ""
                        ' The price is reduced by Scontofiedi percent, so 40 with 25 gives 30,
                        ' shown as "30,00", and 100 gives "0,00". The value is held as a String,
                        ' so it follows the same comma padding used in Totali.
                        percsconto = rsreader2.Item(0) - ((rsreader2.Item(0) / 100) * Scontofiedi)
                        If UBound(Split(percsconto, ",")) = 1 Then
                            If percsconto.LastIndexOf(",") = percsconto.Length - 2 Then
                                resto = "0"
                            ElseIf percsconto.LastIndexOf(",") = percsconto.Length - 1 Then
                                resto = "00"
                            Else
                                resto = ""
                            End If
                        Else
                            resto = ",00"
                        End If
                        DataGridView5.Item(3, DataGridView5.RowCount - 1).Value = percsconto & resto
                        rsreader2.Close()
                    Else
                        DataGridView5.Item(3, DataGridView5.RowCount - 1).Value = "0,00"
                    End If

                    ' The connection is closed after each line, and the next line reopens it.
                    If objConnection.State = ConnectionState.Open Then
                        objConnection.Close()
                    End If
                End If
            Next
        End If
    End Sub

End Class
