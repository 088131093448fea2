' Loads one customer's data from an OLE DB database into this form: personal details, a privacy
' indicator, the fidelity card code, the subscription list and the appointment list. The methods
' share objConnection. Each database method opens it if it is closed, and each one that reads
' stored rows first runs a count query to decide whether to read anything. The customer key is the
' form's ID member. When the customer has no card, riempicampianagrafica calls generaTessera. That
' method counts upward from the highest stored code until it finds a number with a valid check
' digit that controlloESISTENZA reports as unused.
Imports System.Data.OleDb

Partial Public Class SchedaCliente
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' cotrolloprivacy sets both the check state and the back colour of this box from the Privacy
    ''' table.
    ''' </summary>
    Friend WithEvents CheckBox11 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox34 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Shows column 5 of the Anagrafica row, set in riempicampianagrafica.
    ''' </summary>
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    ''' <summary>
    ''' Holds one row per Scadenzario entry of the customer, filled by riempilistaappuntamenti.
    ''' </summary>
    Friend WithEvents DataGridView4 As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Filled by rimpicomboora with 24 whole-hour entries.
    ''' </summary>
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Appends one row to DataGridView2 per subscription of the customer, newest first, and colours
    ''' the description cell by status; nothing here clears the grid, so each call adds rows.
    ''' </summary>
    Private Sub Riempilista2()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim strSQL As String
        Dim objCommand As OleDbCommand
        Dim numero As Integer
        Dim numero2 As Integer
        strSQL = "SELECT count(*) FROM Abbonamenti WHERE IDCliente=?"
        objCommand = New OleDbCommand(strSQL, objConnection)
        objCommand.Parameters.AddWithValue("?", ID.ToString)
        Dim dr As OleDbDataReader
        dr = objCommand.ExecuteReader()
        dr.Read()
        numero = dr(0)
        dr.Close()
        If numero > 0 Then
            strSQL = "SELECT * FROM Abbonamenti WHERE IDCliente=? ORDER BY DataInserimento DESC"
            objCommand = New OleDbCommand(strSQL, objConnection)
            objCommand.Parameters.AddWithValue("?", ID.ToString)
            Dim dr2 As OleDbDataReader
            dr2 = objCommand.ExecuteReader()
            ' The loop reads exactly numero rows from dr2, so it relies on the count and the
            ' ordered select returning the same rows. Subscription column 0 is its ID, column 1
            ' its package ID and column 3 its insertion date.
            For i = 0 To numero - 1
                dr2.Read()
                strSQL = "SELECT count(*) FROM Pacchetti WHERE ID=?"
                Dim objCommand2 As New OleDbCommand(strSQL, objConnection)
                objCommand2.Parameters.AddWithValue("?", dr2(1))
                Dim dr3 As OleDbDataReader
                dr3 = objCommand2.ExecuteReader()
                dr3.Read()
                numero2 = dr3(0)
                dr3.Close()
                ' A subscription whose package ID has no Pacchetti row adds no grid row.
                If numero2 > 0 Then
                    strSQL = "SELECT * FROM Pacchetti WHERE ID=?"
                    Dim objCommand3 As New OleDbCommand(strSQL, objConnection)
                    objCommand3.Parameters.AddWithValue("?", dr2(1))
                    Dim dr4 As OleDbDataReader
                    Dim datadata As Date
                    Dim scadenza As Date
                    dr4 = objCommand3.ExecuteReader()
                    dr4.Read()
                    datadata = dr2(3)
                    ' Expiry is the insertion date plus package column 4 in months; e.g. day 15
                    ' plus 6 gives day 15 six months later, and AddMonths moves a day that doesn't
                    ' exist in the target month to that month's last day.
                    scadenza = datadata.AddMonths(dr4(4))
                    ' Package column 3 chooses how the status is judged; a value other than the
                    ' two cases adds no row for this subscription.
                    Select Case dr4(3).ToString
                        Case "DURATA"
                            Me.DataGridView2.Rows.Add(1)
                            Me.DataGridView2.Item(0, Me.DataGridView2.RowCount - 1).Value = dr2(0) 'ID
                            Me.DataGridView2.Item(1, Me.DataGridView2.RowCount - 1).Value = dr4(1) 'Pacchetto
                            Me.DataGridView2.Item(2, Me.DataGridView2.RowCount - 1).Value = dr4(2) 'descrizione
                            ' Unlike the QUANTITA branch, this column gets the Date value itself
                            ' rather than day/month/year text.
                            Me.DataGridView2.Item(3, Me.DataGridView2.RowCount - 1).Value = datadata
                            Me.DataGridView2.Item(4, Me.DataGridView2.RowCount - 1).Value = dr4(25) 'colore
                            ' Green while today is before expiry, red from the expiry day on.
                            If Date.Today.Date < scadenza Then
                                Me.DataGridView2.Item(2, Me.DataGridView2.RowCount - 1).Style.ForeColor = Color.Green
                            Else
                                Me.DataGridView2.Item(2, Me.DataGridView2.RowCount - 1).Style.ForeColor = Color.Red
                            End If
                        Case "QUANTITA"
                            ' Slot arrays are used from index 1 to 5; index 0 is zeroed and never
                            ' filled. servizio and prodotto hold IDs as strings, so the zeroing
                            ' stores "0".
                            Dim servizio(5) As String
                            Dim prodotto(5) As String
                            Dim qtaservizio(5) As Integer
                            Dim qtaprodotto(5) As Integer
                            Dim qtaservizioDB(5) As Integer
                            Dim qtaprodottoDB(5) As Integer
                            Dim qtaRISULTATO(10) As Integer
                            For j = 0 To 5
                                servizio(j) = 0
                                prodotto(j) = 0
                                qtaservizio(j) = 0
                                qtaprodotto(j) = 0
                                qtaservizioDB(j) = 0
                                qtaprodottoDB(j) = 0
                            Next
                            For j = 0 To 10
                                qtaRISULTATO(j) = 0
                            Next
                            ' Package columns 5 to 24 hold five service pairs, then five product
                            ' pairs, each an ID followed by its allowed quantity; e.g. the second
                            ' service is columns 7 and 8.
                            servizio(1) = dr4(5)
                            servizio(2) = dr4(7)
                            servizio(3) = dr4(9)
                            servizio(4) = dr4(11)
                            servizio(5) = dr4(13)
                            prodotto(1) = dr4(15)
                            prodotto(2) = dr4(17)
                            prodotto(3) = dr4(19)
                            prodotto(4) = dr4(21)
                            prodotto(5) = dr4(23)
                            qtaservizio(1) = dr4(6)
                            qtaservizio(2) = dr4(8)
                            qtaservizio(3) = dr4(10)
                            qtaservizio(4) = dr4(12)
                            qtaservizio(5) = dr4(14)
                            qtaprodotto(1) = dr4(16)
                            qtaprodotto(2) = dr4(18)
                            qtaprodotto(3) = dr4(20)
                            qtaprodotto(4) = dr4(22)
                            qtaprodotto(5) = dr4(24)
                            ' Usage is counted only for StatisticheClienti rows dated after the
                            ' day before the insertion date, written month first as a
                            ' #month/day/year# literal, so a date-only Data on the insertion day
                            ' is included.
                            strSQL = "SELECT count(*) FROM StatisticheClienti WHERE (Data>#" & datadata.AddDays(-1).Month & "/" & datadata.AddDays(-1).Day & "/" & datadata.AddDays(-1).Year & "# AND IDPacchetto=?)"
                            Dim Command4 As New OleDbCommand(strSQL, objConnection)
                            Command4.Parameters.AddWithValue("?", dr4(0).ToString)
                            Dim dr5 As OleDbDataReader
                            dr5 = Command4.ExecuteReader()
                            dr5.Read()
                            numero2 = dr5(0)
                            dr5.Close()
                            If numero2 > 0 Then
                                Dim dd As String = ""
                                ' For each slot, two SUM queries total the usage of that service
                                ' and of that product under this package. A SUM over no rows comes
                                ' back as DBNull, whose empty text leaves the quantity at 0.
                                For k = 1 To 5
                                    strSQL = "SELECT SUM(QTA) FROM StatisticheClienti WHERE Data>#" & datadata.AddDays(-1).Month & "/" & datadata.AddDays(-1).Day & "/" & datadata.AddDays(-1).Year & "# AND IDServizio=? AND IDPacchetto=?"
                                    Dim Command20 As New OleDbCommand(strSQL, objConnection)
                                    Command20.Parameters.AddWithValue("?", servizio(k))
                                    Command20.Parameters.AddWithValue("?", dr4(0).ToString)
                                    Dim dr20 As OleDbDataReader
                                    dr20 = Command20.ExecuteReader()
                                    dr20.Read()
                                    If Not dr20(0).ToString = "" Then
                                        qtaservizioDB(k) = dr20(0)
                                    End If
                                    dr20.Close()
                                    strSQL = "SELECT SUM(QTA) FROM StatisticheClienti WHERE Data>#" & datadata.AddDays(-1).Month & "/" & datadata.AddDays(-1).Day & "/" & datadata.AddDays(-1).Year & "# AND IDProdotto=? AND IDPacchetto=?"
                                    Dim Command2 As New OleDbCommand(strSQL, objConnection)
                                    Command2.Parameters.AddWithValue("?", prodotto(k))
                                    Command2.Parameters.AddWithValue("?", dr4(0).ToString)
                                    Dim dr2big As OleDbDataReader
                                    dr2big = Command2.ExecuteReader()
                                    dr2big.Read()
                                    If Not dr2big(0).ToString = "" Then
                                        qtaprodottoDB(k) = dr2big(0)
                                    End If
                                    dr2big.Close()
                                Next
                                For k = 1 To 5
                                    ' A slot is flagged 1 when usage reaches or passes its allowed
                                    ' quantity; e.g. allowed 5 and used 5 gives 1, used 3 gives 0.
                                    ' A slot whose allowed quantity is 0 is always flagged.
                                    ' Service flags go to indexes 1–5 and product flags to 6–10.
                                    If qtaservizio(k) > qtaservizioDB(k) Then
                                        qtaRISULTATO(k) += 0
                                    ElseIf qtaservizio(k) < qtaservizioDB(k) Or qtaservizio(k) = qtaservizioDB(k) Then
                                        qtaRISULTATO(k) += 1
                                    End If
                                Next
                                For k = 1 To 5
                                    If qtaprodotto(k) > qtaprodottoDB(k) Then
                                        qtaRISULTATO(k + 5) += 0
                                    ElseIf qtaprodotto(k) < qtaprodottoDB(k) Or qtaprodotto(k) = qtaprodottoDB(k) Then
                                        qtaRISULTATO(k + 5) += 1
                                    End If
                                Next
                                ' conta counts the flagged slots out of ten, since index 0 stays
                                ' 0: all ten gives red, none gives green, anything between gives
                                ' blue.
                                Dim conta As Integer = 0
                                For k = 0 To 10
                                    If qtaRISULTATO(k) = 1 Then
                                        conta = conta + 1
                                    End If
                                Next
                                Me.DataGridView2.Rows.Add(1)
                                Me.DataGridView2.Item(0, Me.DataGridView2.RowCount - 1).Value = dr2(0) 'ID
                                Me.DataGridView2.Item(1, Me.DataGridView2.RowCount - 1).Value = dr4(1) 'Pacchetto
                                Me.DataGridView2.Item(2, Me.DataGridView2.RowCount - 1).Value = dr4(2) 'descrizione
                                Me.DataGridView2.Item(3, Me.DataGridView2.RowCount - 1).Value = datadata.Day & "/" & datadata.Month & "/" & datadata.Year
                                Me.DataGridView2.Item(4, Me.DataGridView2.RowCount - 1).Value = dr4(25) 'colore
                                If conta = 10 Then
                                    Me.DataGridView2.Item(2, Me.DataGridView2.RowCount - 1).Style.ForeColor = Color.Red
                                ElseIf conta = 0 Then
                                    Me.DataGridView2.Item(2, Me.DataGridView2.RowCount - 1).Style.ForeColor = Color.Green
                                Else
                                    Me.DataGridView2.Item(2, Me.DataGridView2.RowCount - 1).Style.ForeColor = Color.Blue
                                End If
                            Else
                                ' With no usage rows for this package since insertion, the
                                ' subscription is shown green without checking each slot.
                                Me.DataGridView2.Rows.Add(1)
                                Me.DataGridView2.Item(2, Me.DataGridView2.RowCount - 1).Style.ForeColor = Color.Green
                                Me.DataGridView2.Item(0, Me.DataGridView2.RowCount - 1).Value = dr2(0) 'ID
                                Me.DataGridView2.Item(1, Me.DataGridView2.RowCount - 1).Value = dr4(1) 'Pacchetto
                                Me.DataGridView2.Item(2, Me.DataGridView2.RowCount - 1).Value = dr4(2) 'descrizione
                                Me.DataGridView2.Item(3, Me.DataGridView2.RowCount - 1).Value = datadata.Day & "/" & datadata.Month & "/" & datadata.Year
                                Me.DataGridView2.Item(4, Me.DataGridView2.RowCount - 1).Value = dr4(25) 'colore
                            End If
                    End Select
                    dr4.Close()
                End If
            Next
            dr2.Close()
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

    End Sub
    ''' <summary>
    ''' Offers the hours "0:00" to "23:00". Setting SelectedText writes "9:00" into the edit part of
    ''' the box rather than choosing an item by index.
    ''' </summary>
    Private Sub rimpicomboora()
        ComboBox2.Items.Clear()
        For i = 0 To 23
            ComboBox2.Items.Add(i & ":00")
        Next
        ComboBox2.SelectedText = "9:00"
    End Sub
    ''' <summary>
    ''' Fills DataGridView4 with the customer's Scadenzario rows, ordered by Fatto and then
    ''' insertion date; any runtime error jumps to the Errore label.
    ''' </summary>
    Private Sub riempilistaappuntamenti()
        On Error GoTo Errore
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim strSQL As String
        Dim objCommand As OleDbCommand
        Dim dr As OleDbDataReader
        Dim numero2 As Integer


        strSQL = "SELECT count(*) FROM Scadenzario WHERE Cliente = ?"
        objCommand = New OleDbCommand(strSQL, objConnection)
        objCommand.Parameters.AddWithValue("?", ID)
        dr = objCommand.ExecuteReader()
        dr.Read()
        numero2 = dr(0)
        dr.Close()
        If numero2 > 0 Then
            strSQL = "SELECT * FROM Scadenzario WHERE  Cliente = ? ORDER BY Fatto, Datainserimento ASC"
            objCommand = New OleDbCommand(strSQL, objConnection)
            objCommand.Parameters.AddWithValue("?", ID)
            dr = objCommand.ExecuteReader()
            ' Cells are written at row index i while each new row is appended at the end. Row i is
            ' the row just added only if the grid was empty on entry, and the Else branch clears
            ' the grid only when there are no appointments.
            For i = 0 To numero2 - 1
                dr.Read()
                DataGridView4.Rows.Add(1)
                ' Column 10 is turned into text and converted back to Date with the current
                ' culture before being shown as day/month/year.
                Dim insdate As Date = dr(10).ToString
                DataGridView4.Item(0, i).Value = dr(0) 'ID appuntamento
                DataGridView4.Item(1, i).Value = insdate.Day & "/" & insdate.Month & "/" & insdate.Year 'data appuntamento
                DataGridView4.Item(2, i).Value = dr(3).ToString 'servizio appuntamento
                DataGridView4.Item(3, i).Value = dr(13).ToString 'ID Operatrice
                ' The time is columns 6 to 9 joined with no separator.
                DataGridView4.Item(4, i).Value = dr(6).ToString & dr(7).ToString & dr(8).ToString & dr(9).ToString 'ora appuntamento
                ' Fatto "S" colours the row blue, any other value red; the colour goes to the last
                ' row, which is row i under the empty-grid rule above.
                If dr(11).ToString = "S" Then
                    DataGridView4.Rows(DataGridView4.Rows.Count - 1).Cells(1).Style.ForeColor = Color.Blue
                    DataGridView4.Rows(DataGridView4.Rows.Count - 1).Cells(2).Style.ForeColor = Color.Blue
                    DataGridView4.Rows(DataGridView4.Rows.Count - 1).Cells(3).Style.ForeColor = Color.Blue
                    DataGridView4.Rows(DataGridView4.Rows.Count - 1).Cells(4).Style.ForeColor = Color.Blue
                Else
                    DataGridView4.Rows(DataGridView4.Rows.Count - 1).Cells(1).Style.ForeColor = Color.Red
                    DataGridView4.Rows(DataGridView4.Rows.Count - 1).Cells(2).Style.ForeColor = Color.Red
                    DataGridView4.Rows(DataGridView4.Rows.Count - 1).Cells(3).Style.ForeColor = Color.Red
                    DataGridView4.Rows(DataGridView4.Rows.Count - 1).Cells(4).Style.ForeColor = Color.Red
                End If
            Next
            dr.Close()
        Else
            Me.DataGridView4.Rows.Clear()
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

' Normal flow also falls through to this label; Err.Number is then 0, so the message and the log
' line appear only after an error.
Errore:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends one line to Error.log in the application folder with day/month/year,
            ' hour:minute, the error number, Erl and the description; AppendAllText creates the
            ' file if it is missing.
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If

    End Sub
    ''' <summary>
    ''' Checks the box and colours it green when at least one Privacy row references Me.ID;
    ''' otherwise it clears the box and colours it red.
    ''' </summary>
    Private Sub cotrolloprivacy()
        Dim objCommand As OleDbCommand
        Dim numero As Integer
        Dim myCommand As New OleDbCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        myCommand.Connection = objConnection
        Dim dr As OleDbDataReader
        Dim strSQL As String


        strSQL = "SELECT Count(*) FROM Privacy WHERE Cliente=?"
        objCommand = New OleDbCommand(strSQL, objConnection)
        objCommand.Parameters.AddWithValue("?", Me.ID)
        dr = objCommand.ExecuteReader()
        dr.Read()
        numero = dr(0)
        dr.Close()
        If numero > 0 Then
            Me.CheckBox11.Checked = True
            Me.CheckBox11.BackColor = Color.Green
        Else
            Me.CheckBox11.Checked = False
            Me.CheckBox11.BackColor = Color.Red
        End If

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

    End Sub
    ''' <summary>
    ''' Copies the Anagrafica row for Me.ID into the text fields and date picker, then finds or
    ''' proposes a fidelity card code. The result of dr.Read is not checked, so an ID with no
    ''' Anagrafica row makes dr(0) throw.
    ''' </summary>
    Private Sub riempicampianagrafica()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim datacalve As Date
        Dim riformatoa As Date
        Dim strSQL As String
        Dim objCommand As OleDbCommand
        strSQL = "SELECT * FROM Anagrafica WHERE ID=?"
        objCommand = New OleDbCommand(strSQL, objConnection)
        objCommand.Parameters.AddWithValue("?", Me.ID)
        Dim dr As OleDbDataReader
        dr = objCommand.ExecuteReader()
        dr.Read()
        Me.TextBox35.Text = dr(0)
        Me.TextBox18.Text = dr(1).ToString
        Me.TextBox1.Text = dr(2).ToString
        Me.TextBox2.Text = dr(3).ToString
        Me.TextBox3.Text = dr(12).ToString
        datacalve = dr(5)
        ' The date is rebuilt as day/month/year text and parsed with the current (Italian) culture;
        ' the stored value is used unchanged only if that parse fails.
        If DateTime.TryParse(datacalve.Day & "/" & datacalve.Month & "/" & datacalve.Year, riformatoa) = True Then
            Me.DateTimePicker1.Value = riformatoa
        Else
            Me.DateTimePicker1.Value = datacalve
        End If
        Me.TextBox5.Text = dr(21).ToString
        Me.TextBox6.Text = dr(24).ToString
        ' TextBox9 joins columns 26 to 29 with no separator.
        Me.TextBox9.Text = dr(26).ToString & dr(27).ToString & dr(28).ToString & dr(29).ToString
        Me.TextBox34.Text = dr(18).ToString
        ' Column 19 is used only when column 18 is empty.
        If Me.TextBox34.Text = "" Then
            Me.TextBox34.Text = dr(19).ToString
        End If
        dr.Close()
        Dim ss As Object
        strSQL = "SELECT count(*) FROM TessereFidelity WHERE IDCliente=?"
        Dim objcommand2 As New OleDbCommand(strSQL, objConnection)
        objcommand2.Parameters.AddWithValue("?", Me.ID.ToString)
        Dim drr As OleDbDataReader
        drr = objcommand2.ExecuteReader()
        drr.Read()
        ss = drr(0)
        drr.Close()
        ' ss holds the count as an Object, so the comparison is late-bound. With a card, its code
        ' is shown. Without one, a candidate code goes to TextBox28, TESSERA is set to 0 and
        ' Label36 turns red; these methods don't store the candidate.
        If ss > 0 Then
            strSQL = "SELECT Codice FROM TessereFidelity WHERE IDCliente=?"
            Dim objcommand3 As New OleDbCommand(strSQL, objConnection)
            objcommand3.Parameters.AddWithValue("?", Me.ID.ToString)
            Dim drr2 As OleDbDataReader
            drr2 = objcommand3.ExecuteReader()
            drr2.Read()
            Me.TextBox28.Text = drr2(0).ToString
            drr2.Close()
        Else
            ' generaTessera and controlloESISTENZA each close the connection before returning, so
            ' the close check below finds it already closed.
            generaTessera()
            TESSERA = 0
            Me.Label36.ForeColor = Color.Red
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

    End Sub
    ''' <summary>
    ''' Writes into TextBox28 the next unused 13-digit code with a valid check digit. The search
    ''' starts from MAX(Codice), or from codicebase's initial value when the table is empty.
    ''' </summary>
    Private Sub generaTessera()
        Dim a, b As Integer
        Dim chiaveconta As Integer
        Dim chiavefinale As Integer
        Dim numerochiave As Integer
        Dim codicebase As Long = 1100000000000
        Dim codegenerato(13) As Integer
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim cmd As Object
        cmd = "SELECT count(*) FROM TessereFidelity"
        Dim myCommand As New OleDbCommand(cmd, objConnection)
        Dim dr As OleDbDataReader
        dr = myCommand.ExecuteReader()
        dr.Read()
        Dim ee = dr(0)
        dr.Close()
        If ee > 0 Then
            cmd = "SELECT MAX(Codice) FROM TessereFidelity"
            Dim myCommand2 As New OleDbCommand(cmd, objConnection)
            Dim dr2 As OleDbDataReader
            dr2 = myCommand2.ExecuteReader()
            dr2.Read()
            ' MAX(Codice) must convert to Long and have at least 13 digits, because the digit loop
            ' below reads characters 0 to 12 of its text.
            codicebase = dr2(0)
            dr2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        ' On success cy is set to 3 so Next ends the loop; every failure resets cy to 0, so the
        ' loop ends only once a code passes. Because the search starts at the highest stored code,
        ' the first pass fails the existence check and moves on to the next number.
        For cy = 0 To 3
            For j = 1 To 13
                ' codegenerato(j) is digit j, counted from 1, of the code's decimal text.
                codegenerato(j) = Int(codicebase.ToString().Chars(j - 1).ToString)
            Next
            chiaveconta = codegenerato(1) + codegenerato(3) + codegenerato(5) + codegenerato(7) + codegenerato(9) + codegenerato(11)
            chiavefinale = codegenerato(2) + codegenerato(4) + codegenerato(6) + codegenerato(8) + codegenerato(10) + codegenerato(12)
            ' Odd positions weigh 1 and even positions weigh 3; e.g. digits
            ' 1,2,3,4,5,6,7,8,9,0,1,2 give chiaveconta 26, chiavefinale 22 and numerochiave
            ' 3*22+26 = 92.
            numerochiave = 3 * chiavefinale + chiaveconta
            ' b becomes the smallest i that makes numerochiave+i a multiple of 10, which is always
            ' found by i = 9; for 92 that is 8.
            For i = 0 To 10
                Math.DivRem(numerochiave + i, 10, a)
                If a = 0 Then
                    b = i
                    Exit For
                End If
            Next
            ' A candidate is accepted only when digit 13 equals the computed check digit and
            ' controlloESISTENZA returns 1; otherwise the next number is tried, and roughly one
            ' number in ten passes the check digit.
            If b = codegenerato(13) Then
                If controlloESISTENZA(codicebase) = 1 Then
                    Me.TextBox28.Text = codicebase
                    cy = 3
                Else
                    codicebase = codicebase + 1
                    cy = 0
                End If
            Else
                codicebase = codicebase + 1
                cy = 0
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns 1 when no TessereFidelity row has Codice equal to numero's text and 0 otherwise, as
    ''' an Object because no return type is declared. It opens and closes the connection itself.
    ''' </summary>
    Public Function controlloESISTENZA(ByVal numero As Object)

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim cmd As String
        Dim rst As Object
        Dim cntr As Object
        cmd = "SELECT count(*) FROM TessereFidelity WHERE Codice=?"
        Dim myCommand2 As New OleDbCommand(cmd, objConnection)
        ' Concatenating "" passes numero to the query as its text form.
        myCommand2.Parameters.AddWithValue("?", numero & "")
        Dim dr2 As OleDbDataReader
        dr2 = myCommand2.ExecuteReader()
        dr2.Read()
        cntr = dr2(0)
        dr2.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        If cntr > 0 Then
            rst = 0
        Else
            rst = 1
        End If

        Return rst

    End Function
End Class
