' Records per-item customer statistics once a session is settled, plus two UI handlers that lead
' up to it. PreparaStatCLIServizi and PreparaStatCLIProdotti walk the rows of DataGridView5 and
' DataGridView6. For each row they use up one unit of any active quantity subscription, pick the
' VAT rate, and insert a StatisticheClienti row tied to the newest Servito record. Products also
' get a StatCli row, filled through the RicavaDati and RicafaNomeDip lookups. Those lookups never
' open objConnection themselves, so they only work while a caller holds it open.
Imports System.Data.OleDb
Partial Public Class SchedaLavoro
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Grid columns used here are 0 for the service ID, 1 for a check value and 4 for the operator
    ''' ID; one statistics row is written per grid row.
    ''' </summary>
    Private Sub PreparaStatCLIServizi()
        Dim Stringa As String = ""
        Dim x, y, z As Integer

        '**********************************************************************************
        ' STATISTICHE CLIENTE SERVIZIO
        '**********************************************************************************
        x = DataGridView5.RowCount
        ' Stored in the Checkx column as the text "SI" or "NO" rather than as a boolean.
        Dim CheckX As String = "NO"
        ' Holds column 2 of the matched subscription row, which is written as IDPacchetto; it
        ' stays empty when the customer has no active subscription for the item.
        Dim USATO As String = ""

        ' With an empty grid nothing is read or written and the connection is left as it was.
        If x > 0 Then
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            '***********************************************************
            Stringa = "SELECT ID FROM Servito ORDER BY ID DESC"
            ' Every row written below is linked to the Servito record with the highest ID, so that
            ' record must exist before this runs; on an empty Servito table Read finds nothing and
            ' reading column 0 throws.
            Dim ComX As OleDbCommand = New OleDbCommand(Stringa, objConnection)
            Dim rdX As OleDbDataReader = ComX.ExecuteReader()
            rdX.Read()
            z = rdX(0)
            rdX.Close()

            For y = 0 To x - 1
                ' An unchecked cell compares equal to False and gives "NO"; any other value gives
                ' "SI".
                If DataGridView5.Item(1, y).Value = False Then
                    CheckX = "NO"
                Else
                    CheckX = "SI"
                End If
                ' The connection is closed at the end of every pass, so it has to be reopened for
                ' each row after the first.
                If objConnection.State = ConnectionState.Closed Then objConnection.Open()

                ' Built month first because Access date literals between # marks are read as
                ' month/day/year whatever the regional settings are.
                Dim Oggi As String = Date.Today.Month & "/" & Date.Today.Day & "/" & Date.Today.Year
                ' A subscription counts when a QUANTITA one has USATO below QTA, or when a DURATA
                ' one has Data2 after today.
                Stringa = "SELECT Count(*) FROM ABBControlS WHERE IDServizio=? AND IDCliente=" & Me.ClienteServito & " AND (((USATO)<QTA AND TIPO='QUANTITA') OR (Data2>#" & Oggi & "# AND TIPO='DURATA'))"

                Dim ComX1 As OleDbCommand = New OleDbCommand(Stringa, objConnection)
                ComX1.Parameters.AddWithValue("@IDServizio", DataGridView5.Item(0, y).Value)
                Dim rdX1 As OleDbDataReader = ComX1.ExecuteReader()
                rdX1.Read()
                ' The count is read first so that the detailed query and the usage update only run
                ' when at least one subscription matches.
                Dim TotABB As Object = rdX1(0)
                rdX1.Close()

                If TotABB > 0 Then
                    Stringa = "SELECT * FROM ABBControlS WHERE IDServizio=? AND IDCliente=" & Me.ClienteServito & " AND (((USATO)<QTA AND TIPO='QUANTITA') OR (Data2>#" & Oggi & "# AND TIPO='DURATA'))"

                    Dim ComX2 As OleDbCommand = New OleDbCommand(Stringa, objConnection)
                    ComX2.Parameters.AddWithValue("@IDServizio", DataGridView5.Item(0, y).Value)
                    Dim rdX2 As OleDbDataReader = ComX2.ExecuteReader()
                    ' Without ORDER BY, when several subscriptions qualify, only the first row the
                    ' reader returns is consumed and used.
                    rdX2.Read()

                    ' A DURATA subscription is valid by date alone and is not consumed, while a
                    ' QUANTITA one gains one used unit, matching the fixed QTA of 1 written below.
                    Select Case rdX2(5)
                        Case "DURATA"
                        Case "QUANTITA"
                            ' Runs while rdX2 is still open on the same connection, and the row is
                            ' matched by its column 0 value.
                            Stringa = "UPDATE ABBControlS SET USATO=(Usato+1) WHERE ID=?"
                            Dim Com7 As New OleDbCommand(Stringa, objConnection)
                            Com7.Parameters.AddWithValue("@ID", rdX2(0))
                            Dim Adt7 As OleDbDataAdapter
                            Adt7 = Com7.ExecuteScalar
                    End Select


                    USATO = rdX2(2)
                    rdX2.Close()
                Else
                    USATO = ""
                End If


                ' With CheckBox4 ticked, which Button8 always does, the IVA1 rate applies.
                ' "Esente" also maps to IVA1, and other choices must equal a rate text followed by
                ' "%". If nothing matches, IVA keeps its previous value.
                If CheckBox4.Checked = True Then
                    IVA = Principale.IVA1.Text
                Else
                    Select Case ComboBox4.Text
                        Case "Esente"
                            IVA = Principale.IVA1.Text
                        Case Principale.IVA2.Text & "%"
                            IVA = Principale.IVA2.Text
                        Case Principale.IVA3.Text & "%"
                            IVA = Principale.IVA3.Text
                        Case Principale.IVA4.Text & "%"
                            IVA = Principale.IVA4.Text
                    End Select
                End If



                ' IDProdotto is written as an empty string and QTA as 1. IVA and SCONTO are
                ' concatenated without quotes, so their text must form valid SQL numbers.
                Stringa = "INSERT INTO StatisticheClienti "
                Stringa = Stringa & "(IDServito,IDCliente,IDServizio,"
                Stringa = Stringa & "IDProdotto,IDOperatore,IDPacchetto,"
                Stringa = Stringa & "Data,QTA,Checkx,IVA,Sconto)"
                Stringa = Stringa & " VALUES "
                Stringa = Stringa & "('" & z & "','" & ClienteServito & "',?,"
                Stringa = Stringa & "'',?,?,"
                Stringa = Stringa & "#" & DateTimePicker1.Value.Month & "/" & DateTimePicker1.Value.Day & "/" & DateTimePicker1.Value.Year & "#,1,"
                Stringa = Stringa & "'" & CheckX & "'," & IVA & "," & SCONTO & ")"

                ' OleDb binds parameters by position, so they must follow the order of the ?
                ' marks: service ID, operator ID, then USATO.
                Dim Com4 As New OleDbCommand(Stringa, objConnection)
                Com4.Parameters.AddWithValue("@IDServizio", Convert.ToString(DataGridView5.Item(0, y).Value))
                Com4.Parameters.AddWithValue("@IDOperatore", Convert.ToString(DataGridView5.Item(4, y).Value))
                Com4.Parameters.AddWithValue("@IDPacchetto", USATO)
                Dim Adt4 As OleDbDataAdapter
                Adt4 = Com4.ExecuteScalar


                ' Closed per row so that the next pass starts from a known state.
                If objConnection.State = ConnectionState.Open Then objConnection.Close()
            Next

        End If
    End Sub

    ''' <summary>
    ''' Same steps as the service version, run against DataGridView6 and ABBControlP, with the
    ''' product ID placed in IDProdotto and IDServizio left empty.
    ''' </summary>
    Private Sub PreparaStatCLIProdotti()
        Dim Stringa As String = ""
        Dim x, y, z As Integer
        '**********************************************************************************
        ' STATISTICHE CLIENTE PRODOTTI
        '**********************************************************************************
        x = DataGridView6.RowCount
        Dim CheckX As String = "NO"
        Dim USATO As String = ""

        If x > 0 Then
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            '***********************************************************
            Stringa = "SELECT ID FROM Servito ORDER BY ID DESC"
            Dim ComX As OleDbCommand = New OleDbCommand(Stringa, objConnection)
            Dim rdX As OleDbDataReader = ComX.ExecuteReader()
            rdX.Read()
            z = rdX(0)
            rdX.Close()

            For y = 0 To x - 1
                If DataGridView6.Item(1, y).Value = False Then
                    CheckX = "NO"
                Else
                    CheckX = "SI"
                End If
                If objConnection.State = ConnectionState.Closed Then objConnection.Open()

                Dim Oggi As String = Date.Today.Month & "/" & Date.Today.Day & "/" & Date.Today.Year
                Stringa = "SELECT Count(*) FROM ABBControlP WHERE IDProdotto=? AND IDCliente=" & Me.ClienteServito & " AND ((USATO<QTA AND TIPO='QUANTITA') OR (Data2>#" & Oggi & "# AND TIPO='DURATA'))"

                Dim ComX1 As OleDbCommand = New OleDbCommand(Stringa, objConnection)
                ComX1.Parameters.AddWithValue("@IDProdotto", DataGridView6.Item(0, y).Value)
                Dim rdX1 As OleDbDataReader = ComX1.ExecuteReader()
                rdX1.Read()
                Dim TotABB As Object = rdX1(0)
                rdX1.Close()

                If TotABB > 0 Then
                    Stringa = "SELECT * FROM ABBControlP WHERE IDProdotto=? AND IDCliente=" & Me.ClienteServito & " AND (((USATO)<QTA AND TIPO='QUANTITA') OR (Data2>#" & Oggi & "# AND TIPO='DURATA'))"

                    Dim ComX2 As OleDbCommand = New OleDbCommand(Stringa, objConnection)
                    ComX2.Parameters.AddWithValue("@IDProdotto", DataGridView6.Item(0, y).Value)
                    Dim rdX2 As OleDbDataReader = ComX2.ExecuteReader()
                    rdX2.Read()

                    Select Case rdX2(5)
                        Case "DURATA"
                        Case "QUANTITA"
                            Stringa = "UPDATE ABBControlP SET USATO=(Usato+1) WHERE ID=?"
                            Dim Com7 As New OleDbCommand(Stringa, objConnection)
                            Com7.Parameters.AddWithValue("@ID", rdX2(0))
                            Dim Adt7 As OleDbDataAdapter
                            Adt7 = Com7.ExecuteScalar
                    End Select


                    USATO = rdX2(2)
                    rdX2.Close()
                Else
                    USATO = ""
                End If

                If CheckBox4.Checked = True Then
                    IVA = Principale.IVA1.Text
                Else
                    Select Case ComboBox4.Text
                        Case "Esente"
                            IVA = Principale.IVA1.Text
                        Case Principale.IVA2.Text & "%"
                            IVA = Principale.IVA2.Text
                        Case Principale.IVA3.Text & "%"
                            IVA = Principale.IVA3.Text
                        Case Principale.IVA4.Text & "%"
                            IVA = Principale.IVA4.Text
                    End Select
                End If


                ' The first ? here is IDProdotto, so the three parameters fill IDProdotto,
                ' IDOperatore and IDPacchetto in that order.
                Stringa = "INSERT INTO StatisticheClienti "
                Stringa = Stringa & "(IDServito,IDCliente,IDServizio,"
                Stringa = Stringa & "IDProdotto,IDOperatore,IDPacchetto,"
                Stringa = Stringa & "Data,QTA,Checkx,IVA,Sconto)"
                Stringa = Stringa & " VALUES "
                Stringa = Stringa & "('" & z & "','" & ClienteServito & "','',"
                Stringa = Stringa & "?,?,?,"
                Stringa = Stringa & "#" & DateTimePicker1.Value.Month & "/" & DateTimePicker1.Value.Day & "/" & DateTimePicker1.Value.Year & "#,1,"
                Stringa = Stringa & "'" & CheckX & "'," & IVA & "," & SCONTO & ")"

                Dim Com4 As New OleDbCommand(Stringa, objConnection)
                Com4.Parameters.AddWithValue("@IDProdotto", Convert.ToString(DataGridView6.Item(0, y).Value))
                Com4.Parameters.AddWithValue("@IDOperatore", Convert.ToString(DataGridView6.Item(4, y).Value))
                Com4.Parameters.AddWithValue("@IDPacchetto", USATO)
                Dim Adt4 As OleDbDataAdapter
                Adt4 = Com4.ExecuteScalar

                ' Also logs the sale in StatCli, with Qta fixed at '1', CH taken from CheckX, and
                ' Ora built as hour:minute from the current clock rather than from
                ' DateTimePicker1.
                Stringa = "INSERT INTO StatCli(IDCliente,CodBar,Descrizione,"
                Stringa = Stringa & "Prezzo,Data,Ora,"
                Stringa = Stringa & "Qta,CH,PAG,"
                Stringa = Stringa & "IDMerce,NomeCli,IDDipendente,"
                Stringa = Stringa & "NomeDip,PrezzoListino) VALUES "
                Stringa = Stringa & "(" & ClienteServito & ",?,?,"
                Stringa = Stringa & "?,#" & DateTimePicker1.Value.Month & "/" & DateTimePicker1.Value.Day & "/" & DateTimePicker1.Value.Year & "#,#" & Date.Now.Hour & ":" & Date.Now.Minute & "#,"
                Stringa = Stringa & "'1','" & CheckX & "',?,"
                Stringa = Stringa & "?,?,?,"
                Stringa = Stringa & "?,?)"

                Dim ComStatCli As New OleDbCommand(Stringa, objConnection)
                ' Each RicavaDati call queries Table20 again by the product code, so one row
                ' triggers four lookups plus one employee lookup. Both Prezzo and PrezzoListino
                ' come from position 23.
                ComStatCli.Parameters.AddWithValue("@CodBar", Convert.ToString(RicavaDati(DataGridView6.Item(0, y).Value, 2)))
                ComStatCli.Parameters.AddWithValue("@Descrizione", Convert.ToString(RicavaDati(DataGridView6.Item(0, y).Value, 4)))
                ComStatCli.Parameters.AddWithValue("@Prezzo", Convert.ToString(RicavaDati(DataGridView6.Item(0, y).Value, 23)))
                ComStatCli.Parameters.AddWithValue("@PAG", ComboBox5.Text)
                ComStatCli.Parameters.AddWithValue("@IDMerce", DataGridView6.Item(0, y).Value)
                ComStatCli.Parameters.AddWithValue("@NomeCli", TextBox9.Text)
                ComStatCli.Parameters.AddWithValue("@IDDipendente", DataGridView6.Item(4, y).Value)
                ComStatCli.Parameters.AddWithValue("@NomeDip", Convert.ToString(RicafaNomeDip(DataGridView6.Item(4, y).Value)))
                ComStatCli.Parameters.AddWithValue("@PrezzoListino", Convert.ToString(RicavaDati(DataGridView6.Item(0, y).Value, 23)))
                Dim AdpX As OleDbDataAdapter
                ' Runs before the connection is closed because the lookups above depend on it
                ' being open.
                AdpX = ComStatCli.ExecuteScalar
                If objConnection.State = ConnectionState.Open Then objConnection.Close()
            Next

        End If
    End Sub

    ''' <summary>
    ''' Returns columns 2 and 3 of the matching Dipendenti row joined by a space. It relies on the
    ''' caller's open connection, and an ID with no row makes reading column 2 throw.
    ''' </summary>
    Public Function RicafaNomeDip(ByVal id As Object) As Object
        Dim stringa As String = "SELECT * FROM Dipendenti WHERE ID=?"
        Dim com1 As New OleDbCommand(stringa, objConnection)
        com1.Parameters.AddWithValue("@ID", id)
        Dim rd1 As OleDbDataReader = com1.ExecuteReader()
        rd1.Read()
        Dim RitornoX As String = rd1(2) & " " & rd1(3)
        rd1.Close()
        Return RitornoX
    End Function
    ''' <summary>
    ''' Returns column posizone of the first Table20 row whose CODICE matches, converted to String.
    ''' A Nothing code is sent as an empty string, and a code with no row makes the read throw.
    ''' </summary>
    Public Function RicavaDati(ByVal CODICE As String, ByVal posizone As Integer) As Object
        Dim stringa As String = "SELECT * FROM Table20 WHERE CODICE=?"
        Dim com1 As New OleDbCommand(stringa, objConnection)
        com1.Parameters.AddWithValue("@CODICE", If(CODICE, ""))
        Dim rd1 As OleDbDataReader = com1.ExecuteReader()
        rd1.Read()
        Dim valore As String = rd1(posizone)
        rd1.Close()
        Return valore
    End Function
    ''' <summary>
    ''' Forces CheckBox4 on before recomputing totals. For card payments it copies TextBox10 into
    ''' TextBox15 before Resto runs, and it enables Button4 only when TextBox9 is not empty.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        CheckBox4.Checked = True
        Totali()
        If ComboBox5.Text = "Carta" Then
            TextBox15.Text = TextBox10.Text
        End If
        Resto()
        If TextBox9.Text = "" Then

        Else
            Button4.Enabled = True
        End If
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        insClienteOccasionale()
    End Sub

    ''' <summary>
    ''' Adds an Anagrafica row for a walk-in customer, with the RagioneSociale 'Cliente Occasionale'
    ''' that CaricaClienti leaves out unless CheckBox3 is ticked, and puts it in the waiting list
    ''' through Button1 as a picked customer.
    ''' </summary>
    Private Sub insClienteOccasionale()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim cmd As New OleDbCommand("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,DataNascita,Data) VALUES (?,?,?,?,?)", objConnection)
        ' The "?" names are ignored by OleDb, so these values bind in the column order of the
        ' INSERT.
        cmd.Parameters.AddWithValue("?", "Cliente Occasionale")
        cmd.Parameters.AddWithValue("?", "Cliente")
        cmd.Parameters.AddWithValue("?", "Occasionale")
        cmd.Parameters.AddWithValue("?", Date.Today)
        cmd.Parameters.AddWithValue("?", Date.Today)
        cmd.ExecuteScalar()
        ' MAX(ID) is read right after the insert on the same connection and taken as the new row's
        ' ID.
        Dim cmd1 As New OleDbCommand("SELECT MAX(ID) FROM Anagrafica", objConnection)
        CLIENTElista2 = CInt(cmd1.ExecuteScalar())
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' TextBox1 and CLIENTElista2 are both set before Button1 is clicked, so its handler sees
        ' the new customer.
        TextBox1.Text = "Cliente Occasionale"
        Button1.PerformClick()
    End Sub

End Class
