' Loads one client's record into this form from MySQL: personal data, privacy consent, fidelity
' card, appointments, and the status of each subscription. All loaders share one connection. Each
' loader opens it if it is closed and issues its queries in sequence. Where queries run inside a
' loop over another result, the outer rows are first copied into a DataTable, because MySqlClient
' allows only one open reader per connection. Every query filters on the ID field, so it must hold
' the client key before any loader runs.
Imports MySql.Data.MySqlClient

Partial Public Class zSchedaCliente
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Client key used in every WHERE clause below; the queries embed it either quoted or bare,
    ''' depending on the table.
    ''' </summary>
    Dim ID As Integer
    ''' <summary>
    ''' Set to 0 when the client has no fidelity card; the methods here never assign it any other
    ''' value.
    ''' </summary>
    Dim TESSERA As Integer
    ''' <summary>
    ''' Built once, when the form is created, from the settings text boxes on Principale, so later
    ''' edits to those boxes do not affect this form's connection.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Appointment grid filled by riempilistaappuntamenti: column 0 is the record key, 1 a d/m/yyyy
    ''' date, 2 and 3 text fields, and 4 four fields joined together.
    ''' </summary>
    Friend WithEvents DataGridView4 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox28 As System.Windows.Forms.TextBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents CheckBox11 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox34 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox35 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Subscription grid filled by Riempilista2: column 0 is the subscription key, 1 and 2 are
    ''' package fields, 3 is the start date and 4 is package column 25; the fore colour of column 2
    ''' shows the status.
    ''' </summary>
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Adds one row to DataGridView2 for each of the client's subscriptions whose package still
    ''' exists and whose type is DURATA or QUANTITA, colouring it by expiry date or by consumed
    ''' quantities.
    ''' </summary>
    Private Sub Riempilista2()
        Dim Conta, X As Integer
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim strSQL As String = ""
        Dim myCommand As MySqlCommand
        Dim objReader As MySqlDataReader

        ' The count is taken first because it sets how many rows the loop reads from the table
        ' loaded below.
        strSQL = "SELECT count(*) FROM Abbonamenti WHERE IDCliente='" & CType(ID, String) & "'"
        myCommand = New MySqlCommand(strSQL, objConnection)
        objReader = myCommand.ExecuteReader()
        objReader.Read()
        Conta = CType(objReader.Item(0), Integer)
        objReader.Close()
        If Conta > 0 Then

            ' Newest subscriptions come first. The rows are buffered in tab2 so that src2 can be
            ' closed before the per-row package and statistics queries reuse the connection.
            strSQL = "SELECT * FROM Abbonamenti WHERE IDCliente='" & CType(ID, String) & "' ORDER BY DataInserimento DESC"
            Dim myCommand2 As MySqlCommand = New MySqlCommand(strSQL, objConnection)
            Dim src2 As MySqlDataReader = myCommand2.ExecuteReader()
            Dim tab2 As New DataTable
            tab2.Load(src2)
            src2.Close()
            Dim objReader2 As DataTableReader = tab2.CreateDataReader
            For N As Integer = 0 To Conta - 1
                objReader2.Read()


                ' Column 1 of the subscription row is the package key; if no package matches it,
                ' the subscription adds no row.
                strSQL = "SELECT count(*) FROM Pacchetti WHERE ID=@ID"
                Dim myCommand3 As MySqlCommand = New MySqlCommand(strSQL, objConnection)
                myCommand3.Parameters.AddWithValue("@ID", objReader2.Item(1))
                Dim objReader3 As MySqlDataReader = myCommand3.ExecuteReader()
                objReader3.Read()
                X = CType(objReader3.Item(0), Integer)
                objReader3.Close()

                If X > 0 Then
                    strSQL = "SELECT * FROM Pacchetti WHERE ID=@ID"
                    Dim myCommand4 As MySqlCommand = New MySqlCommand(strSQL, objConnection)
                    myCommand4.Parameters.AddWithValue("@ID", objReader2.Item(1))
                    Dim src4 As MySqlDataReader = myCommand4.ExecuteReader()
                    Dim tab4 As New DataTable
                    tab4.Load(src4)
                    src4.Close()
                    Dim objReader4 As DataTableReader = tab4.CreateDataReader
                    objReader4.Read()


                    ' The expiry is the start date plus package column 4 in months: a start of 15
                    ' January with 3 months gives 15 April.
                    Dim DataA As Date = CType(objReader2.Item(3), Date)
                    Dim DataS As Date = DataA.AddMonths(objReader4.Item(4))

                    ' Any package type other than these two adds no grid row.
                    Select Case objReader4.Item(3).ToString
                        Case "DURATA"
                            DataGridView2.Rows.Add(1)
                            DataGridView2.Item(0, DataGridView2.RowCount - 1).Value = objReader2.Item(0)

                            DataGridView2.Item(1, DataGridView2.RowCount - 1).Value = objReader4.Item(1)
                            DataGridView2.Item(2, DataGridView2.RowCount - 1).Value = objReader4.Item(2)
                            DataGridView2.Item(3, DataGridView2.RowCount - 1).Value = DataA
                            DataGridView2.Item(4, DataGridView2.RowCount - 1).Value = objReader4.Item(25)
                            ' Green only while today is strictly before the expiry, so with the
                            ' example above the row turns red on 15 April itself.
                            If Date.Today.Date < DataS Then DataGridView2.Item(2, DataGridView2.RowCount - 1).Style.ForeColor = Color.Green Else DataGridView2.Item(2, DataGridView2.RowCount - 1).Style.ForeColor = Color.Red

                        Case "QUANTITA"
                            ' Index 0 of the size-6 arrays stays unused. Scadut slots 1–5 track
                            ' services and slots 6–10 track products, while slot 0 stays 0.
                            Dim ServN(5), UtilS(5) As String
                            Dim ServV(5), UtilV(5) As Integer
                            Dim ServVE(5), UtilVE(5) As Integer
                            Dim Scadut(10) As Integer

                            For i As Integer = 0 To 5
                                ServN(i) = CType(0, String)
                                UtilS(i) = CType(0, String)
                                ServV(i) = 0
                                UtilV(i) = 0
                                ServVE(i) = 0
                                UtilVE(i) = 0
                            Next
                            For i As Integer = 0 To 10
                                Scadut(i) = 0
                            Next


                            ' Package columns 5–14 alternate service key and allowed quantity, and
                            ' columns 15–24 alternate product key and allowed quantity.
                            ServN(1) = CType(objReader4.Item(5), String)
                            ServN(2) = CType(objReader4.Item(7), String)
                            ServN(3) = CType(objReader4.Item(9), String)
                            ServN(4) = CType(objReader4.Item(11), String)
                            ServN(5) = CType(objReader4.Item(13), String)

                            UtilS(1) = CType(objReader4.Item(15), String)
                            UtilS(2) = CType(objReader4.Item(17), String)
                            UtilS(3) = CType(objReader4.Item(19), String)
                            UtilS(4) = CType(objReader4.Item(21), String)
                            UtilS(5) = CType(objReader4.Item(23), String)

                            ServV(1) = CType(objReader4.Item(6), Integer)
                            ServV(2) = CType(objReader4.Item(8), Integer)
                            ServV(3) = CType(objReader4.Item(10), Integer)
                            ServV(4) = CType(objReader4.Item(12), Integer)
                            ServV(5) = CType(objReader4.Item(14), Integer)

                            UtilV(1) = CType(objReader4.Item(16), Integer)
                            UtilV(2) = CType(objReader4.Item(18), Integer)
                            UtilV(3) = CType(objReader4.Item(20), Integer)
                            UtilV(4) = CType(objReader4.Item(22), Integer)
                            UtilV(5) = CType(objReader4.Item(24), Integer)

                            ' Comparing against the day before the start date makes usage recorded
                            ' on the start day itself satisfy the strict greater-than.
                            strSQL = "SELECT count(*) FROM StatisticheClienti WHERE (Data>@Data AND IDPacchetto=@IDPacchetto)"
                            Dim myCommandIS As MySqlCommand = New MySqlCommand(strSQL, objConnection)
                            myCommandIS.Parameters.AddWithValue("@Data", My.Forms.Principale.DataMySql(DataA.AddDays(-1D), "D"))
                            myCommandIS.Parameters.AddWithValue("@IDPacchetto", (objReader4.Item(0)).ToString)
                            Dim objReaderIS As MySqlDataReader = myCommandIS.ExecuteReader()
                            objReaderIS.Read()
                            Dim ExistIS As Integer = CType(objReaderIS.Item(0), Integer)
                            objReaderIS.Close()

                            ' When no usage is recorded at all for this package, the else branch
                            ' below shows the row in green without computing per-slot totals.
                            If ExistIS > 0 Then

                                Dim strS As String = ""
                                For i As Integer = 1 To 5
                                    ' SUM returns NULL when no row matches, and that reads back as
                                    ' an empty string, so the consumed total for the slot stays 0.
                                    strSQL = "SELECT SUM(QTA) FROM StatisticheClienti WHERE Data>@Data AND IDServizio=@IDServizio AND IDPacchetto=@IDPacchetto"
                                    Dim myCommandISE As MySqlCommand = New MySqlCommand(strSQL, objConnection)
                                    myCommandISE.Parameters.AddWithValue("@Data", My.Forms.Principale.DataMySql(DataA.AddDays(-1D), "D"))
                                    myCommandISE.Parameters.AddWithValue("@IDServizio", ServN(i))
                                    myCommandISE.Parameters.AddWithValue("@IDPacchetto", (objReader4.Item(0)).ToString)
                                    Dim objReaderISE As MySqlDataReader = myCommandISE.ExecuteReader()
                                    objReaderISE.Read()

                                    If (objReaderISE.Item(0)).ToString <> "" Then ServVE(i) = objReaderISE.Item(0)

                                    objReaderISE.Close()

                                    strSQL = "SELECT SUM(QTA) FROM StatisticheClienti WHERE Data>@Data AND IDProdotto=@IDProdotto AND IDPacchetto=@IDPacchetto"
                                    Dim myCommandISE2 As MySqlCommand = New MySqlCommand(strSQL, objConnection)
                                    myCommandISE2.Parameters.AddWithValue("@Data", My.Forms.Principale.DataMySql(DataA.AddDays(-1D), "D"))
                                    myCommandISE2.Parameters.AddWithValue("@IDProdotto", UtilS(i))
                                    myCommandISE2.Parameters.AddWithValue("@IDPacchetto", (objReader4.Item(0)).ToString)
                                    Dim objReaderISE2 As MySqlDataReader = myCommandISE2.ExecuteReader()
                                    objReaderISE2.Read()

                                    ' The same empty-string check leaves UtilVE(i) at 0 when no
                                    ' product usage matches.
                                    If (objReaderISE2.Item(0)).ToString <> "" Then UtilVE(i) = objReaderISE2.Item(0)

                                    objReaderISE2.Close()

                                Next

                                ' A slot counts as used up once consumption reaches or passes the
                                ' allowance; for example, an allowance of 5 with 5 consumed marks
                                ' the slot.
                                For i As Integer = 1 To 5
                                    If ServV(i) > ServVE(i) Then
                                        Scadut(i) += 0
                                    ElseIf ServV(i) < ServVE(i) Or ServV(i) = ServVE(i) Then
                                        Scadut(i) += 1
                                    End If
                                Next
                                For i As Integer = 1 To 5
                                    If UtilV(i) > UtilVE(i) Then
                                        Scadut(5 + i) += 0
                                    ElseIf UtilV(i) < UtilVE(i) Or UtilV(i) = UtilVE(i) Then
                                        Scadut(5 + i) += 1
                                    End If
                                Next

                                ' Scadt counts the used-up slots, 0 to 10. Slots with an allowance
                                ' of 0 count as used up, so a package with only two service slots
                                ' filled starts at 8 and shows blue until both are exhausted.
                                Dim Scadt As Integer = 0
                                For i As Integer = 0 To 10
                                    If Scadut(i) = 1 Then Scadt += 1
                                Next

                                DataGridView2.Rows.Add(1)
                                DataGridView2.Item(0, DataGridView2.RowCount - 1).Value = objReader2.Item(0)

                                DataGridView2.Item(1, DataGridView2.RowCount - 1).Value = objReader4.Item(1)
                                DataGridView2.Item(2, DataGridView2.RowCount - 1).Value = objReader4.Item(2)
                                ' This branch stores the start date as d/m/yyyy text, while the
                                ' DURATA branch stores the Date value itself.
                                DataGridView2.Item(3, DataGridView2.RowCount - 1).Value = (DataA.Day) & "/" & (DataA.Month) & "/" & (DataA.Year)
                                DataGridView2.Item(4, DataGridView2.RowCount - 1).Value = objReader4.Item(25)
                                ' Red means all ten slots are used up, green means none are, and
                                ' blue means some are.
                                If Scadt = 10 Then DataGridView2.Item(2, DataGridView2.RowCount - 1).Style.ForeColor = Color.Red Else If Scadt = 0 Then DataGridView2.Item(2, DataGridView2.RowCount - 1).Style.ForeColor = Color.Green Else DataGridView2.Item(2, DataGridView2.RowCount - 1).Style.ForeColor = Color.Blue

                            Else

                                DataGridView2.Rows.Add(1)
                                DataGridView2.Item(2, DataGridView2.RowCount - 1).Style.ForeColor = Color.Green
                                DataGridView2.Item(0, DataGridView2.RowCount - 1).Value = objReader2.Item(0)

                                DataGridView2.Item(1, DataGridView2.RowCount - 1).Value = objReader4.Item(1)
                                DataGridView2.Item(2, DataGridView2.RowCount - 1).Value = objReader4.Item(2)
                                DataGridView2.Item(3, DataGridView2.RowCount - 1).Value = (DataA.Day) & "/" & (DataA.Month) & "/" & (DataA.Year)
                                DataGridView2.Item(4, DataGridView2.RowCount - 1).Value = objReader4.Item(25)
                            End If

                    End Select

                    ' The readers are closed each round so that the next iteration's queries and
                    ' the final close find no reader open.
                    objReader4.Close()
                End If

            Next

            objReader2.Close()

        End If


        ' The connection is closed here so that the next loader reopens it.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

    End Sub

    ''' <summary>
    ''' Fills ComboBox2 with the 24 whole hours, "0:00" through "23:00", without leading zeros.
    ''' </summary>
    Private Sub rimpicomboora()
        ComboBox2.Items.Clear()
        For Q As Integer = 0 To 23
            ComboBox2.Items.Add(CType(Q, String) & ":00")
        Next
        ' SelectedText writes into the editable text portion; it does not choose an item by index.
        ComboBox2.SelectedText = "9:00"

    End Sub
    ''' <summary>
    ''' Lists the client's Scadenzario entries in DataGridView4, coloured blue or red by column 11;
    ''' any runtime error is reported and logged instead of propagating.
    ''' </summary>
    Private Sub riempilistaappuntamenti()


        ' Both a normal run and an error end at Err_Handler; only an error leaves Err.Number
        ' nonzero.
        On Error GoTo Err_Handler


        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim conta As Integer
        ' The count decides whether the grid is filled or cleared and how many rows the loop
        ' reads.
        Dim strSQL As String = "SELECT count(*) FROM Scadenzario WHERE Cliente = " & CType(ID, String) & ""

        Dim myCommand As MySqlCommand = New MySqlCommand(strSQL, objConnection)
        Dim objReader As MySqlDataReader = myCommand.ExecuteReader()

        objReader.Read()
        conta = CType(objReader.Item(0), Integer)
        objReader.Close()

        If conta > 0 Then

            ' Rows are grouped by the Fatto column, then ordered by insertion date ascending.
            strSQL = "SELECT * FROM Scadenzario WHERE  Cliente = " & CType(ID, String) & " ORDER BY Fatto, Datainserimento ASC"
            Dim myCommand2 As MySqlCommand = New MySqlCommand(strSQL, objConnection)
            Dim objReader2 As MySqlDataReader = myCommand2.ExecuteReader()
            Dim Data As Date

            For i As Integer = 0 To conta - 1

                objReader2.Read()

                DataGridView4.Rows.Add(1)

                ' Column 10 goes through its string form, so the conversion follows the current
                ' culture's date format.
                Data = CType(objReader2.Item(10).ToString, Date)

                ' Values are written at row index i, while the colours go to the last row; both
                ' refer to the same row only when the grid starts empty.
                DataGridView4.Item(0, i).Value = objReader2.Item(0)
                DataGridView4.Item(1, i).Value = Data.Day & "/" & Data.Month & "/" & Data.Year
                DataGridView4.Item(2, i).Value = objReader2.Item(3).ToString
                DataGridView4.Item(3, i).Value = objReader2.Item(13).ToString
                ' Columns 6 to 9 are joined without separators.
                DataGridView4.Item(4, i).Value = objReader2.Item(6).ToString & objReader2.Item(7).ToString & objReader2.Item(8).ToString & objReader2.Item(9).ToString

                ' Any value other than "S", including an empty one, colours the row red.
                If objReader2.Item(11).ToString = "S" Then ' attivo
                    DataGridView4.Item(1, DataGridView4.Rows.Count - 1).Style.ForeColor = Color.Blue
                    DataGridView4.Item(2, DataGridView4.Rows.Count - 1).Style.ForeColor = Color.Blue
                    DataGridView4.Item(3, DataGridView4.Rows.Count - 1).Style.ForeColor = Color.Blue
                    DataGridView4.Item(4, DataGridView4.Rows.Count - 1).Style.ForeColor = Color.Blue
                Else
                    DataGridView4.Item(1, DataGridView4.Rows.Count - 1).Style.ForeColor = Color.Red
                    DataGridView4.Item(2, DataGridView4.Rows.Count - 1).Style.ForeColor = Color.Red
                    DataGridView4.Item(3, DataGridView4.Rows.Count - 1).Style.ForeColor = Color.Red
                    DataGridView4.Item(4, DataGridView4.Rows.Count - 1).Style.ForeColor = Color.Red

                End If

            Next

            objReader2.Close()
        Else
            ' The grid is cleared only when the client has no entries; otherwise new rows are
            ' appended to whatever it already holds.
            DataGridView4.Rows.Clear()

        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

' Execution also reaches this label after a successful run, so the Err.Number test keeps that case
' silent.
Err_Handler:

        If Err.Number <> 0 Then

            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")

            ' Appends one line per error to Error.log in the application folder, giving the
            ' d/m/yyyy date, the hour and minute, the error number, Erl, the form name and the
            ' description.
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & CStr(Err.Number) & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)

        End If

        Exit Sub

    End Sub
    ''' <summary>
    ''' Sets CheckBox11 from whether any Privacy row exists for the client: checked on a green
    ''' background, or unchecked on red.
    ''' </summary>
    Private Sub cotrolloprivacy()

        Dim c As Integer
        Dim cPrivacyCheck As New MySqlCommand

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        cPrivacyCheck.Connection = objConnection

        Dim strSQL As String = "SELECT Count(*) FROM Privacy WHERE Cliente=" & CType(ID, String) & ""
        Dim myCommand As MySqlCommand = New MySqlCommand(strSQL, objConnection)
        Dim objReader As MySqlDataReader = myCommand.ExecuteReader()
        objReader.Read()
        c = CType(objReader.Item(0), Integer)
        objReader.Close()

        If c > 0 Then
            CheckBox11.Checked = True
            CheckBox11.BackColor = Color.Green
        Else
            CheckBox11.Checked = False
            CheckBox11.BackColor = Color.Red
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

    End Sub
    ''' <summary>
    ''' Fills the personal-data controls from the client's Anagrafica row, then shows the fidelity
    ''' card code or, when none exists, calls generaTessera and marks Label36 red.
    ''' </summary>
    Private Sub riempicampianagrafica()


        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim strSQL As String = "SELECT * FROM Anagrafica WHERE ID=" & CType(ID, String) & ""
        Dim myCommand As MySqlCommand = New MySqlCommand(strSQL, objConnection)
        Dim objReader As MySqlDataReader = myCommand.ExecuteReader()

        ' The result of Read is not checked, so the method expects an Anagrafica row to exist for
        ' ID; reading items with no row present throws.
        objReader.Read()

        TextBox35.Text = CType(objReader.Item(0), String) ' Codice
        TextBox18.Text = (objReader.Item(1)).ToString ' Cognome
        TextBox1.Text = (objReader.Item(2)).ToString ' Nome
        TextBox2.Text = (objReader.Item(3)).ToString ' Sesso
        TextBox3.Text = (objReader.Item(12)).ToString ' CITTADINANZA

        ' Column 5 is converted to Date implicitly, so a NULL value in that column raises a cast
        ' error here.
        Dim newDate1 As Date = (objReader.Item(5))


        Dim result As Date
        ' If the rebuilt day/month/year text does not parse, the stored date is used unchanged.
        If DateTime.TryParse(newDate1.Day & "/" & newDate1.Month & "/" & newDate1.Year, result) Then
            DateTimePicker1.Value = result
        Else
            DateTimePicker1.Value = newDate1
        End If

        TextBox5.Text = (objReader.Item(21)).ToString  ' Telefono
        TextBox6.Text = (objReader.Item(24)).ToString  ' Cellulare
        ' Columns 26 to 29 are joined without separators.
        TextBox9.Text = (objReader.Item(26)).ToString + (objReader.Item(27)).ToString + (objReader.Item(28)).ToString + (objReader.Item(29)).ToString
        TextBox34.Text = (objReader.Item(18)).ToString  ' Codice Fiscale

        If TextBox34.Text = "" Then ' Spostamento partita iva anche in codice fiscale dato che è in pò prioritario nella stampa.
            TextBox34.Text = (objReader.Item(19)).ToString  ' partita iva
        End If

        objReader.Close()

        ' The count decides between showing an existing card and calling generaTessera.
        strSQL = "SELECT count(*) FROM TessereFidelity WHERE IDCliente='" & CType(ID.ToString, String) & "'"
        Dim myCommand2 As MySqlCommand = New MySqlCommand(strSQL, objConnection)
        Dim NumTessera As Object
        Dim objReader2 As MySqlDataReader = myCommand2.ExecuteReader()
        objReader2.Read()
        NumTessera = objReader2.Item(0)
        objReader2.Close()

        ' NumTessera is an Object, so the comparison with 0 is resolved at run time.
        If NumTessera > 0 Then
            ' If several cards exist, only the first row returned is shown.
            strSQL = "SELECT Codice FROM TessereFidelity WHERE IDCliente='" & CType(ID.ToString, String) & "'"
            Dim myCommand3 As MySqlCommand = New MySqlCommand(strSQL, objConnection)
            Dim objReader3 As MySqlDataReader = myCommand3.ExecuteReader()
            objReader3.Read()
            TextBox28.Text = (objReader3.Item(0)).ToString ' TESSERA

            objReader3.Close()

        Else
            generaTessera()
            TESSERA = 0
            Label36.ForeColor = Color.Red
        End If

        ' Closing here leaves the connection ready for the next loader to reopen.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

    End Sub

End Class
