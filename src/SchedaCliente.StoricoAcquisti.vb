' Saves edits to one customer's record, registers a loyalty card once, and lists that customer's
' sales for a date range in DataGridView1. Button2_Click runs salvamodificheanagarafica, which
' updates Anagrafica and writes a row to Operazioni. It then calls salvatessera, which inserts
' into TessereFidelity, but only while TESSERA is 0. Mostra clears the grid and calls Riempilista,
' which counts the matching StatisticheClienti rows, adds that many grid rows and fills them. For
' each row it looks up the description and price in ServiziOLD or Table20, the package rules in
' Pacchetti and the operator in Dipendenti. Every method shares objConnection, opening it only if
' it is closed and closing it when done.
Imports System.Data.OleDb

Partial Public Class SchedaCliente
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents DateTimePicker4 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    ''' <summary>
    ''' Button3, Button8 and Button9 are switched on or off together by Button5_Click, and Button41
    ''' is enabled by ControlloModuloSMS.
    ''' </summary>
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox26 As System.Windows.Forms.TextBox
    Friend WithEvents DateTimePicker5 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents DateTimePicker7 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePicker8 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Button41 As System.Windows.Forms.Button

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        salvamodificheanagarafica()


        ' TESSERA works as a one-shot flag: after the first successful card insert it is set to 1,
        ' so later saves update only the customer data and never add a second TessereFidelity row.
        If TESSERA = 0 Then


            Me.salvatessera()

            Me.Label36.ForeColor = Color.Black

            TESSERA = 1
        End If

    End Sub

    Private Sub salvatessera()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim objCommand As OleDbCommand

        Dim objReader As OleDbDataAdapter


        ' The date goes in as an Access literal in month/day/year order, so the 5th of March in
        ' year Y becomes #3/5/Y#; ID is concatenated as quoted text, while Codice is bound through
        ' the single ? placeholder.
        Dim sqlcomand1 = "INSERT INTO TessereFidelity (Codice,IDCliente,DataIN,note1,note2,note3,note4) VALUES " & "(" & "?" & "," & "'" & ID & "'" & "," & "#" & Date.Today.Month & "/" & Date.Today.Day & "/" & Date.Today.Year & "#" & "," & "'','','','')"
        objCommand = New OleDbCommand(sqlcomand1, (objConnection))
        objCommand.Parameters.AddWithValue("@Codice", Me.TextBox28.Text)
        ' The insert runs through ExecuteScalar, so an exception here (for example a rejected
        ' Codice) skips the close below and leaves TESSERA at 0.
        objReader = objCommand.ExecuteScalar()


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

    ''' <summary>
    ''' Updates the customer's Anagrafica row from the form fields, then writes an audit row to
    ''' Operazioni, opening and closing objConnection around each statement.
    ''' </summary>
    Private Sub salvamodificheanagarafica()
        Dim objCommand As OleDbCommand
        Dim objReader As OleDbDataAdapter

        Dim data1 As String

        ''''''''''''''Suddivisione Noto1 in 4 note da 250 caratteri ciascuna
        Dim Note(3) As String
        Note(0) = ""
        Note(1) = ""
        Note(2) = ""
        Note(3) = ""
        Dim jj As Integer = 0

        Dim sqlcommand As String
        Dim jj1 As Integer = 0

        '''qui aggiungo il codice che separa le note successive alla prima
        Dim i As Integer
        ' Splits TextBox9 into at most four 250-character slices. With 600 characters: slice 0 is
        ' 0–249, slice 1 is 250–499, slice 2 is 500–599, and the loop exits with Note(3) left
        ' empty. Exactly 250 characters fill only Note(0). Empty text gives Substring(0,0), which
        ' is "". Past 1000 characters the fourth slice still takes only 250, and the rest is not
        ' saved.
        For i = 0 To 3
            Dim diffe0 As Integer = Me.TextBox9.Text.Length - (250 * i)
            If diffe0 > 250 Then
                Note(i) = Me.TextBox9.Text.Substring(250 * i, 250)
            Else
                Note(i) = Me.TextBox9.Text.Substring(250 * i, Me.TextBox9.Text.Length - (250 * i))
                Exit For
            End If
        Next i

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' Month/day/year order matches the Access # date literal that is inlined into the UPDATE
        ' below, rather than bound as a parameter.
        data1 = CStr(Me.DateTimePicker1.Value.Date.Month) & "/" & CStr(Me.DateTimePicker1.Value.Date.Day) & "/" & CStr(Me.DateTimePicker1.Value.Date.Year)

        ' OleDb binds ? by position, not by name, so the AddWithValue calls below must stay in
        ' exactly this placeholder order: RagioneSociale through Mail1. DataNascita and ID are not
        ' parameters.
        sqlcommand = "UPDATE Anagrafica SET RagioneSociale=?,Cognome=?,Nome=?,DomCitta=?,DataNascita=#" & data1 & "#,Tel2=?,Cell1=?,Nota1=?,Nota2=?,Nota3=?,Nota4=?,Mail1=?" & " " & "WHERE ID=" & ID & ""

        objCommand = New OleDbCommand(sqlcommand, (objConnection))
        objCommand.Parameters.AddWithValue("@RagioneSociale", Me.TextBox18.Text)
        objCommand.Parameters.AddWithValue("@Cognome", Me.TextBox1.Text)
        objCommand.Parameters.AddWithValue("@Nome", Me.TextBox2.Text)
        objCommand.Parameters.AddWithValue("@DomCitta", Me.TextBox3.Text)
        objCommand.Parameters.AddWithValue("@Tel2", Me.TextBox5.Text)
        objCommand.Parameters.AddWithValue("@Cell1", Me.TextBox6.Text)
        objCommand.Parameters.AddWithValue("@Nota1", Note(0))
        objCommand.Parameters.AddWithValue("@Nota2", Note(1))
        objCommand.Parameters.AddWithValue("@Nota3", Note(2))
        objCommand.Parameters.AddWithValue("@Nota4", Note(3))
        objCommand.Parameters.AddWithValue("@Mail1", Me.TextBox34.Text)
        objReader = objCommand.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        '''''Compilazione registro operazioni modifica dati di 1 cliente
        Dim people As String
        ' The user recorded in the log is taken from Principale.TextBox6 at save time.
        people = Principale.TextBox6.Text

        ' Data and Ora are written as text built from Now, and Ora has no zero padding: 9:05 is
        ' stored as "9:5". Testo and Utente are bound by position.
        sqlcommand = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & CStr(Now.Date) & "','" & CStr(Now.Hour) & ":" & CStr(Now.Minute) & "',?,?);"
        Dim objCommand1 As OleDbCommand
        Dim objReader1 As OleDbDataAdapter


        objCommand1 = New OleDbCommand(sqlcommand, (objConnection))
        objCommand1.Parameters.AddWithValue("@Testo", "Modificati, da scheda, i dati del Cliente: " & Me.TextBox1.Text & " " & Me.TextBox2.Text)
        objCommand1.Parameters.AddWithValue("@Utente", people)
        objReader1 = objCommand1.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


        ' Reached only if both the update and the log insert complete without an exception.
        MsgBox("I dati del cliente sono stati modificati.")


    End Sub

    Private Sub Button5s_Click(sender As Object, e As EventArgs) Handles Button5s.Click
        stampa()
    End Sub


    Private Sub stampa()


        ' StampaTessera opens as an MDI child of Principale.
        StampaTessera.MdiParent = Principale
        StampaTessera.Show()

    End Sub

    ''' <summary>
    ''' Button1s and Button29 both refresh the sales list.
    ''' </summary>
    Private Sub Button1s_Click(sender As Object, e As EventArgs) Handles Button1s.Click, Button29.Click

        Mostra()
    End Sub


    Private Sub Mostra()

        ' Riempilista appends rows and then writes cells from index 0 upward, so without this
        ' clear the old rows would be overwritten and the new empty rows would pile up at the end.
        DataGridView1.Rows.Clear()

        Riempilista()
        Label7.Text = "Elementi trovati : " & CStr(DataGridView1.RowCount)


    End Sub

    ''' <summary>
    ''' Fills DataGridView1 in two passes with the same WHERE clause: a count to size the grid, then
    ''' the rows themselves, read in descending DATA order.
    ''' </summary>
    Private Sub Riempilista()

        Dim objCommand As OleDbCommand

        Dim objReader As OleDbDataReader = Nothing

        Dim stringa1 As String = ""
        ''''Acquisizione delle vendite riguardanti il nuovo cliente:
        Dim data1 As String
        Dim data2 As String
        ' The picked range is widened by one day on each side because the query uses strict > and
        ' <. Picking the 10th to the 12th gives DATA>#…/9/…# AND DATA<#…/13/…#, so both end dates
        ' are included.
        data1 = DateTimePicker2.Value.AddDays(-1).Month & "/" & DateTimePicker2.Value.AddDays(-1).Day & "/" & DateTimePicker2.Value.AddDays(-1).Year
        data2 = DateTimePicker3.Value.AddDays(1).Month & "/" & DateTimePicker3.Value.AddDays(1).Day & "/" & DateTimePicker3.Value.AddDays(1).Year


        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Try


        ' Users other than "Amministratore" see only rows with Checkx='NO'; the administrator sees
        ' every row.
        If Principale.TextBox1.Text = "Amministratore" Then
            stringa1 = ""
        Else
            stringa1 = " AND Checkx='NO'"
        End If

        Dim sqlcommand As String
        ' The count and the SELECT below must keep identical filters, because the fill loop calls
        ' Read exactly nolists times without checking its result.
        sqlcommand = "SELECT count(*) FROM StatisticheClienti WHERE IDCliente='" + CStr(Me.ID) + "' AND (DATA>" + "#" + data1 + "#" + " AND DATA<" + "#" + data2 + "#)" + stringa1
        objCommand = New OleDbCommand(sqlcommand, Me.objConnection)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        Dim nolists As Integer
        nolists = objReader(0)
        objReader.Close()
        If nolists > 0 Then
            ' Rows.Add(n) appends n empty rows, which the loop then fills by index.
            DataGridView1.Rows.Add(nolists)
            Dim cc As Integer = 0
            sqlcommand = "SELECT * FROM StatisticheClienti WHERE IDCliente='" + CStr(Me.ID) + "' AND (DATA>" + "#" + data1 + "#" + " AND DATA<" + "#" + data2 + "#)" + stringa1 + " ORDER BY DATA DESC"
            objCommand = New OleDbCommand(sqlcommand, Me.objConnection)
            objReader = objCommand.ExecuteReader()

            Dim i As Integer = 0

            For i = 0 To (nolists - 1)

                objReader.Read()
                DataGridView1.Item(0, i).Value = objReader(0)

                '############################################################
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ''''''''''''''Servizio puntuale riguardante lo ZERO''''''''''''''''''''''
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                '############################################################
                If Integer.TryParse(objReader(3).ToString, cc) Then

                    ' This runs only when field 3 parses as an integer, which is used as the
                    ' ServiziOLD ID. The service reader stays open while the package or existence
                    ' checks run.
                    sqlcommand = "SELECT Descrizione,Prezzo FROM ServiziOLD WHERE ID=?"

                    Dim objserviziocomand As OleDbCommand

                    Dim objserizioreader As OleDbDataReader
                    objserviziocomand = New OleDbCommand(sqlcommand, objConnection)
                    objserviziocomand.Parameters.AddWithValue("@ID", cc)
                    objserizioreader = objserviziocomand.ExecuteReader()
                    objserizioreader.Read()

                    ' An empty field 6 means the sale is not tied to a package. A count confirms
                    ' the service still exists before its reader's fields are used.
                    If objReader(6).ToString = "" Then

                        sqlcommand = "SELECT count(*) FROM ServiziOLD WHERE ID=?"

                        Dim objcontrollocommand As OleDbCommand

                        Dim objcontrolloreader As OleDbDataReader
                        objcontrollocommand = New OleDbCommand(sqlcommand, objConnection)
                        objcontrollocommand.Parameters.AddWithValue("@ID", cc)
                        objcontrolloreader = objcontrollocommand.ExecuteReader()
                        objcontrolloreader.Read()
                        Dim nservizi As Integer
                        nservizi = objcontrolloreader(0)
                        objcontrolloreader.Close()
                        If nservizi > 0 Then
                            DataGridView1.Item(1, i).Value = objserizioreader(0).ToString
                            ' The amount is quantity (field 8) × (price − price×f11/100 +
                            ' price×f11/100×f10/100). For price 50, f11 = 20, f10 = 50 and
                            ' quantity 2, that is 2 × (50 − 10 + 5) = 90.
                            DataGridView1.Item(5, i).Value = objReader(8) * (objserizioreader(1) - (objserizioreader(1) / 100 * objReader(11)) + (objserizioreader(1) / 100 * objReader(11) / 100 * objReader(10)))
                        Else

                            DataGridView1.Item(1, i).Value = "Servizio rimosso"
                            DataGridView1.Item(5, i).Value = 0

                        End If

                    Else

                        ' Field 6 holds a Pacchetti ID. For Modo "ABBOMANENTO" the amount is 0.
                        ' For "SCONTO" it is quantity × price less the Sconto percentage: price
                        ' 40, Sconto 25, quantity 3 gives 90. Any other Modo leaves columns 1 and
                        ' 5 blank.
                        sqlcommand = "SELECT Modo,Prezzo,Sconto FROM Pacchetti WHERE ID=?"
                        Dim objpacchettocommand As OleDbCommand

                        Dim objpacchettoreader As OleDbDataReader

                        objpacchettocommand = New OleDbCommand(sqlcommand, objConnection)
                        objpacchettocommand.Parameters.AddWithValue("@ID", Integer.Parse(objReader(6).ToString))
                        objpacchettoreader = objpacchettocommand.ExecuteReader()
                        objpacchettoreader.Read()

                        Select Case objpacchettoreader(0)
                            Case "ABBOMANENTO"
                                DataGridView1.Item(1, i).Value = objserizioreader(0).ToString
                                DataGridView1.Item(5, i).Value = 0
                            Case "SCONTO"
                                DataGridView1.Item(1, i).Value = objserizioreader(0).ToString
                                DataGridView1.Item(5, i).Value = objReader(8) * (objserizioreader(1) - (objserizioreader(1) / 100 * objpacchettoreader(2)))
                        End Select
                        objpacchettoreader.Close()

                        ' Green marks package rows. The administrator recolouring further down
                        ' tests for this colour.
                        DataGridView1.Rows(i).DefaultCellStyle.ForeColor = Color.Green

                    End If

                    objserizioreader.Close()


                    ' Column 4 holds the quantity from field 8.
                    DataGridView1.Item(4, i).Value = objReader(8)

                End If
                '############################################################
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ''''''''''''''''''''''''''''FINE''''''''''''''''''''''''''''''''''''''''''
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                '############################################################

                '############################################################
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ''''''''''''''Servizio puntuale riguardante lo UNO'''''''''''''''''''''''
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                '############################################################


                If Integer.TryParse(objReader(4).ToString, cc) Then

                    ' When field 4 parses as an integer, the same pricing runs against Table20 by
                    ' Codice, with CampoA3 as the description and CampoV2 as the price. If fields
                    ' 3 and 4 both parse, this block overwrites columns 1, 4 and 5.
                    sqlcommand = "SELECT CampoA3,CampoV2 FROM Table20 WHERE Codice=?"

                    Dim objafrodisiacicommand As OleDbCommand

                    Dim objafrodisiacoreader As OleDbDataReader

                    objafrodisiacicommand = New OleDbCommand(sqlcommand, Me.objConnection)
                    objafrodisiacicommand.Parameters.AddWithValue("@Codice", objReader(4).ToString)
                    objafrodisiacoreader = objafrodisiacicommand.ExecuteReader()
                    objafrodisiacoreader.Read()
                    If objReader(6).ToString = "" Then
                        DataGridView1.Item(1, i).Value = objafrodisiacoreader(0).ToString
                        ' Same formula as the ServiziOLD case, with CampoV2 as the price.
                        DataGridView1.Item(5, i).Value = objReader(8) * (objafrodisiacoreader(1) - (objafrodisiacoreader(1) / 100 * objReader(11)) + (objafrodisiacoreader(1) / 100 * objReader(11) / 100 * objReader(10)))

                    Else
                        sqlcommand = "SELECT Modo,Prezzo,Sconto FROM Pacchetti WHERE ID=?"
                        Dim objpacchettocommand As OleDbCommand

                        Dim objpacchettoreader As OleDbDataReader

                        objpacchettocommand = New OleDbCommand(sqlcommand, objConnection)
                        objpacchettocommand.Parameters.AddWithValue("@ID", Integer.Parse(objReader(6).ToString))
                        objpacchettoreader = objpacchettocommand.ExecuteReader()
                        objpacchettoreader.Read()

                        Select Case objpacchettoreader(0)
                            Case "ABBOMANENTO"
                                DataGridView1.Item(1, i).Value = objafrodisiacoreader(0).ToString
                                DataGridView1.Item(5, i).Value = 0
                            Case "SCONTO"
                                DataGridView1.Item(1, i).Value = objafrodisiacoreader(0).ToString
                                DataGridView1.Item(5, i).Value = objReader(8) * (objafrodisiacoreader(1) - (objafrodisiacoreader(1) / 100 * objpacchettoreader(2)))
                        End Select
                        objpacchettoreader.Close()

                        DataGridView1.Rows(i).DefaultCellStyle.ForeColor = Color.Green

                    End If

                    objafrodisiacoreader.Close()
                    DataGridView1.Item(4, i).Value = objReader(8)

                End If
                '############################################################
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ''''''''''''''''''''''''''''FINE''''''''''''''''''''''''''''''''''''''''''
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                '############################################################


                ''''''''''''''''''''''Acquisizione del nome dell'operatore:''''''''''''''''''''''''''
                sqlcommand = "SELECT Cognome, Nome FROM Dipendenti WHERE ID=?"
                Dim objoperatorecommand As OleDbCommand
                Dim objoperatorereader As OleDbDataReader

                objoperatorecommand = New OleDbCommand(sqlcommand, Me.objConnection)
                ' Column 5 must hold an integer operator ID, or Integer.Parse throws and the fill
                ' stops.
                objoperatorecommand.Parameters.AddWithValue("@ID", Integer.Parse(objReader(5).ToString))
                objoperatorereader = objoperatorecommand.ExecuteReader()
                objoperatorereader.Read()
                ' Column 3 shows the operator as Cognome followed by Nome.
                DataGridView1.Item(3, i).Value = objoperatorereader(0).ToString & " " & objoperatorereader(1).ToString
                objoperatorereader.Close()



                ' For the administrator, rows whose field 9 is "SI" are recoloured: a green
                ' package row turns blue, and any other row turns red.
                If Principale.TextBox1.Text = "Amministratore" And objReader(9).ToString = "SI" Then
                    If DataGridView1.Rows(i).DefaultCellStyle.ForeColor = Color.Green Then
                        DataGridView1.Rows(i).DefaultCellStyle.ForeColor = Color.Blue
                    Else
                        DataGridView1.Rows(i).DefaultCellStyle.ForeColor = Color.Red

                    End If

                End If

            Next
            objReader.Close()
        End If
        Finally
        ' Closes the main reader if the loop stopped early through an exception, then closes the
        ' connection whatever happened.
        If objReader IsNot Nothing AndAlso Not objReader.IsClosed Then
            objReader.Close()
        End If
        ''''''''''''''''''''''''''''''''''''''''''''''Fine acquisizione vendite''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If objConnection.State = ConnectionState.Open Then

            objConnection.Close()

        End If
        End Try

    End Sub

    ''' <summary>
    ''' On first display the sales list is filled and the SMS button state is set.
    ''' </summary>
    Private Sub SchedaCliente_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Mostra()
        ControlloModuloSMS()

        ' The string "01/month/year" is converted to a Date using the current culture. Under a
        ' day-first culture it becomes the first day of DateTimePicker7's month.
        DateTimePicker8.Value = "01/" & DateTimePicker7.Value.Month & "/" & DateTimePicker7.Value.Year

    End Sub
    Private Sub ControlloModuloSMS()
        ' Only the exact text "0" disables Button41; any other value, including empty, enables it.
        If Principale.TextBoxSMS.Text = "0" Then
            Button41.Enabled = False
        Else
            Button41.Enabled = True
        End If
    End Sub

    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick, DataGridView9.CellContentClick

    End Sub
    ''' <summary>
    ''' Prepares a new entry: the fields are enabled and cleared, and only Button9 (save) remains
    ''' usable.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        attivacampi()
        cancellacampi()
        Button9.Enabled = True
        Button8.Enabled = False
        Button3.Enabled = False

    End Sub
    Private Sub attivacampi()
        TextBox16.Enabled = True
        TextBox15.Enabled = True
        TextBox14.Enabled = True
        TextBox11.Enabled = True
        TextBox10.Enabled = True
        TextBox4.Enabled = True
        TextBox26.Enabled = True
        ComboBox2.Enabled = True
        CheckBox1.Enabled = True
        DateTimePicker4.Enabled = True
        DateTimePicker5.Enabled = True
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        cancellacampi()
    End Sub
    ''' <summary>
    ''' Resets the entry fields and sets both pickers to today without changing whether they are
    ''' enabled.
    ''' </summary>
    Private Sub cancellacampi()

        TextBox16.Text = ""

        TextBox15.Text = ""

        TextBox14.Text = ""

        TextBox4.Text = ""

        TextBox11.Text = ""

        TextBox10.Text = ""

        TextBox26.Text = ""

        ComboBox2.Text = ""

        CheckBox1.Checked = False

        DateTimePicker4.Value = Date.Today

        DateTimePicker5.Value = Date.Today

    End Sub
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        ' Nothing is saved and the appointment list is not refreshed unless ComboBox2 has a value;
        ' otherwise a warning is shown.
        If ComboBox2.Text <> "" Then
            salvanuono()
            DataGridView4.Rows.Clear()
            riempilistaappuntamenti()
        Else
            MsgBox("Prima di salvare è necessario selezionare un orario.", MsgBoxStyle.Exclamation)
        End If

    End Sub

End Class
