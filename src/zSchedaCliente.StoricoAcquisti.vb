' Customer-card form logic that works through a shared MySQL connection, objConnection: each
' method opens it if it is closed and closes it when done. generaTessera picks a fidelity code by
' walking up from the highest stored code to the next number that has a valid check digit and is
' not yet stored, and shows it in TextBox28. Button2 then saves the customer's edited details,
' logs the change in Operazioni and, while TESSERA is 0, inserts that code. Riempilista fills
' DataGridView1 with the customer's purchase history for a date range, looking up service, item,
' package and employee data for each row. The remaining handlers enable, clear and save the
' appointment entry fields.
Imports MySql.Data.MySqlClient
Imports MySql.Data
Partial Public Class zSchedaCliente
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Button41 is enabled or disabled by ControlloModuloSMS each time the form is shown. The
    ''' fields below are enabled by attivacampi and reset by cancellacampi.
    ''' </summary>
    Friend WithEvents Button41 As System.Windows.Forms.Button
    Friend WithEvents DateTimePicker4 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox26 As System.Windows.Forms.TextBox
    Friend WithEvents DateTimePicker5 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Riempilista writes grid columns 0, 1, 3, 4 and 5 of this history grid and never writes
    ''' column 2.
    ''' </summary>
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' DateTimePicker2 and DateTimePicker3 are the first and last day of the history range that
    ''' Riempilista reads.
    ''' </summary>
    Friend WithEvents DateTimePicker2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePicker3 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label7 As System.Windows.Forms.Label

    ''' <summary>
    ''' The search starts from 1100000000000 when TessereFidelity is empty, and from MAX(Codice)
    ''' otherwise. It then tests numbers one by one until one passes both checks. The result only
    ''' goes to TextBox28; nothing is written to the database here.
    ''' </summary>
    Private Sub generaTessera()
        Dim modulo As Integer
        Dim numero As Long
        numero = 1100000000000
        Dim condizione As Integer
        Dim vettore(13) As Integer
        Dim controllo As Integer
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim query As String
        Dim condition = Nothing

        query = "SELECT count(*) FROM TessereFidelity"
        Dim objCmd_ As MySqlCommand = New MySqlCommand(query, objConnection)
        Dim dr_ As MySqlDataReader = objCmd_.ExecuteReader()

        ' count(*) always returns exactly one row, so the result of Read is not checked.
        dr_.Read()
        condition = dr_(0)
        dr_.Close()


        ' MAX(Codice) is itself the starting number. It always fails the existence test, so the
        ' search really begins just above it.
        If condition > 0 Then
            query = "SELECT MAX(Codice) FROM TessereFidelity"

            Dim objCmd2_ As MySqlCommand = New MySqlCommand(query, objConnection)
            Dim dr2_ As MySqlDataReader = objCmd2_.ExecuteReader()

            dr2_.Read()
            numero = dr2_(0)
            dr2_.Close()

        End If
        ' The connection is closed before the loop because controlloESISTENZA opens and closes it
        ' itself on every call.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Dim j, a As Integer
        ' Each rejected number leaves X at 1, while an accepted number sets it to 3 and then 4.
        ' Reaching 4 is the only way past Loop While X <= 3.
        Dim X As Integer = 0
        Do

            ' The first 13 decimal digits of numero go into vettore(1..13) and vettore(0) stays
            ' unused, so numero must have at least 13 digits.
            For C = 1 To 13
                vettore(C) = Int(numero.ToString()(C - 1).ToString)
            Next
            ' Positions 1–11 with odd numbers are weighted 1 and the even positions 2–12 are
            ' weighted 3, as in an EAN-13 check digit. Digit 13 is the check digit under test.
            a = (vettore(1) + vettore(3) + vettore(5) + vettore(7) + vettore(9) + vettore(11))
            j = vettore(2) + vettore(4) + vettore(6) + vettore(8) + vettore(10) + vettore(12)
            controllo = 3 * j + a

            ' This finds the r that raises controllo to a multiple of 10, and r is always in 0–9.
            ' Example: for 1100000000000, a = 1 and j = 1, so controllo = 4 and r = 6. The last
            ' digit is 0, so the search steps on and first accepts 1100000000006 if it is not
            ' already stored.
            For r = 0 To 10
                Math.DivRem(controllo + r, 10, modulo)
                If modulo = 0 Then condizione = r : Exit For
            Next


            ' A number is kept only when its check digit matches and controlloESISTENZA reports it
            ' free (1). Otherwise the next integer is tried.
            If condizione = vettore(13) Then
                If controlloESISTENZA(numero) = 1 Then
                    TextBox28.Text = numero
                    X = 3
                Else
                    numero = numero + 1
                    X = 0
                End If
            Else
                numero = numero + 1
                X = 0
            End If
            X = X + 1
        Loop While X <= 3

    End Sub

    ''' <summary>
    ''' Returns 1 when no TessereFidelity row has this Codice and 0 when one or more do. The code is
    ''' bound as text, and objConnection is opened and closed around the query.
    ''' </summary>
    Function controlloESISTENZA(ByVal numero) As Object
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim query As String = "SELECT count(*) FROM TessereFidelity WHERE Codice=@Codice"
        Dim objCmd_ As MySqlCommand = New MySqlCommand(query, objConnection)
        objCmd_.Parameters.AddWithValue("@Codice", CStr(numero))
        Dim dr_ As MySqlDataReader = objCmd_.ExecuteReader()
        Dim condition

        dr_.Read()
        condition = dr_(0)
        dr_.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If condition > 0 Then
            Return 0
        Else
            Return 1
        End If
    End Function


    ''' <summary>
    ''' The customer details are saved first. The card is inserted only while TESSERA is 0, and
    ''' setting TESSERA to 1 afterwards stops a second click from inserting it again.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        salvamodificheanagarafica()
        If TESSERA = 0 Then
            salvatessera()
            Label36.ForeColor = Color.Black
            TESSERA = 1
        End If
    End Sub
    ''' <summary>
    ''' Inserts whatever code is in TextBox28 for the current customer ID, with today's date and
    ''' four empty notes.
    ''' </summary>
    Private Sub salvatessera()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim query As String

        ' The date goes to Principale.DataMySql as day/month/year text with mode "D".
        query = "INSERT INTO TessereFidelity (Codice,IDCliente,DataIN,note1,note2,note3,note4) VALUES " & "(@Codice,'" & ID & "','" & Principale.DataMySql(DateTime.Today.Day & "/" & DateTime.Today.Month & "/" & DateTime.Today.Year, "D") & "','','','','')"


        Dim objCmd_ As MySqlCommand = New MySqlCommand(query, objConnection)
        objCmd_.Parameters.AddWithValue("@Codice", TextBox28.Text)

        Dim dr_ As MySqlClient.MySqlDataAdapter = objCmd_.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub
    ''' <summary>
    ''' Writes the edited fields back to the Anagrafica row for ID. It then logs the change in
    ''' Operazioni under the user named in Principale.TextBox6 and confirms with a message box.
    ''' </summary>
    Private Sub salvamodificheanagarafica()
        Dim comando As MySqlCommand
        Dim vettorenote(3) As String
        Dim indiceancora As Integer
        For indiceancora = 0 To 3
            vettorenote(indiceancora) = ""
        Next
        Dim ii As Integer = 0

        ' TextBox9 is split into up to four 250-character notes, stopping at the first part that
        ' holds the rest. Example: 600 characters give 0–249, 250–499 and 500–599, and Nota4 stays
        ' empty. Text past 1000 characters is not stored, and empty text gives four empty notes.
        For i As Integer = 0 To 3
            If TextBox9.Text.Length - 250 * i > 250 Then
                vettorenote(i) = TextBox9.Text.Substring(250 * i, 250)
            Else
                vettorenote(i) = TextBox9.Text.Substring(250 * i, (TextBox9.Text.Length - 250 * i))
                Exit For

            End If

        Next i
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' The birth date is passed to DataMySql as day/month/year text, read in the current culture.
        Dim DATA As String = DateTimePicker1.Value.Date.Day & "/" & DateTimePicker1.Value.Date.Month & "/" & DateTimePicker1.Value.Date.Year

        ' Only the birth date and ID are joined into the SQL text; every other value is sent as a
        ' parameter.
        Dim query As String = "UPDATE Anagrafica SET RagioneSociale=@RagioneSociale,Cognome=@Cognome,Nome=@Nome,DomCitta=@DomCitta,DataNascita='" & Principale.DataMySql(DATA, "D") & "',Tel2=@Tel2,Cell1=@Cell1,Nota1=@Nota1,Nota2=@Nota2,Nota3=@Nota3,Nota4=@Nota4,Mail1=@Mail1 WHERE ID=" & ID & ""
        comando = New MySqlCommand(query, objConnection)
        comando.Parameters.AddWithValue("@RagioneSociale", TextBox18.Text)
        comando.Parameters.AddWithValue("@Cognome", TextBox1.Text)
        comando.Parameters.AddWithValue("@Nome", TextBox2.Text)
        comando.Parameters.AddWithValue("@DomCitta", TextBox3.Text)
        comando.Parameters.AddWithValue("@Tel2", TextBox5.Text)
        comando.Parameters.AddWithValue("@Cell1", TextBox6.Text)
        comando.Parameters.AddWithValue("@Nota1", vettorenote(0))
        comando.Parameters.AddWithValue("@Nota2", vettorenote(1))
        comando.Parameters.AddWithValue("@Nota3", vettorenote(2))
        comando.Parameters.AddWithValue("@Nota4", vettorenote(3))
        comando.Parameters.AddWithValue("@Mail1", TextBox34.Text)
        Dim dr_ As MySqlClient.MySqlDataAdapter = comando.ExecuteScalar()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        '_______________________SALVO LO STORICO

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim UTENTE As String = Principale.TextBox6.Text
        ' The date is sent with mode "D" and the time as hour:minute text with an empty mode.
        ' Minutes are not zero-padded, so 9:05 is passed as "9:5".
        Dim query2 As String = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Principale.DataMySql(Now.Date, "D") & "','" & Principale.DataMySql(Now.Hour & ":" & Now.Minute, "") & "',@Testo,@Utente);"




        Dim comando2 As MySqlCommand
        comando2 = New MySqlCommand(query2, objConnection)
        comando2.Parameters.AddWithValue("@Testo", "Modificati, da scheda, i dati del Cliente: " & TextBox1.Text & " " & TextBox2.Text)
        comando2.Parameters.AddWithValue("@Utente", UTENTE)
        Dim dr_2 As MySqlClient.MySqlDataAdapter = comando2.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        MsgBox("I dati del cliente sono stati modificati.")
    End Sub

    Private Sub Button5s_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5s.Click
        stampa()
    End Sub

    ''' <summary>
    ''' Opens StampaTessera as an MDI child of Principale.
    ''' </summary>
    Private Sub stampa()
        StampaTessera.MdiParent = Principale
        StampaTessera.Show()

    End Sub

    Private Sub Button1s_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Rebuilds the history grid from scratch, then shows the number of grid rows in Label7.
    ''' </summary>
    Private Sub Mostra()
        DataGridView1.Rows.Clear()
        Riempilista()
        Label7.Text = "Elementi trovati : " & DataGridView1.RowCount
    End Sub
    Private Sub Riempilista()

        ' Each end of the range is widened by one day because the query uses strict > and <.
        ' Picking 10 to 12 March selects DATA after 9 March and before 13 March, which keeps both
        ' picked days for date-only values.
        Dim Data_In As String = DateTimePicker2.Value.AddDays(-1).Day & "/" & DateTimePicker2.Value.AddDays(-1).Month & "/" & DateTimePicker2.Value.AddDays(-1).Year
        Dim Data_Out As String = DateTimePicker3.Value.AddDays(1).Day & "/" & DateTimePicker3.Value.AddDays(1).Month & "/" & DateTimePicker3.Value.AddDays(1).Year
        Dim numero As Integer
        Dim Ordine As String
        Dim stringaMySql_5 As String
        Dim intervento As String = ""
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Try
        ' Administrators see every row; any other user sees only rows with Checkx='NO'.
        If Principale.TextBox1.Text = "Amministratore" Then
            intervento = ""
        Else : intervento = " AND Checkx='NO'"
        End If
        Dim query As String = "SELECT count(*) FROM StatisticheClienti WHERE IDCliente='" & ID & "' AND (DATA>'" & Principale.DataMySql(Data_In, "D") & "' AND DATA<'" & Principale.DataMySql(Data_Out, "D") & "')" & intervento
        Dim objCmd_0 As MySqlCommand = New MySqlCommand(query, objConnection)
        Dim dr_0 As MySqlDataReader = objCmd_0.ExecuteReader()
        dr_0.Read()
        numero = dr_0(0)
        dr_0.Close()
        Dim numeroselezionato As Integer
        ' The grid gets exactly numero rows from the count, and the loop reads that many rows from
        ' the SELECT. Both queries must therefore match the same rows.
        If numero > 0 Then
            DataGridView1.Rows.Add(numero)
            Ordine = "SELECT * FROM StatisticheClienti WHERE IDCliente='" & ID & "' AND (DATA>'" & Principale.DataMySql(Data_In, "D") & "' AND DATA<'" & Principale.DataMySql(Data_Out, "D") & "')" & intervento & " ORDER BY DATA DESC"
            Dim objCommand As MySqlCommand = New MySqlCommand(Ordine, objConnection)
            ' The rows are read into a table first, so that the lookups below can use the same
            ' connection, which allows one open MySqlDataReader at a time.
            Dim src As MySqlDataReader = objCommand.ExecuteReader()
            Dim tab As New DataTable
            tab.Load(src)
            src.Close()
            Dim objReader As DataTableReader = tab.CreateDataReader

            ' For each history row, grid columns 1, 4 and 5 come from a service (row column 3) or
            ' a Table20 item (row column 4), and column 3 comes from the employee. The text colour
            ' marks packages and the SI flag.
            For I = 0 To (numero - 1)




                ' StatisticheClienti columns are read by position: 3 is the service ID, 4 the Table20 code, 5
                ' the employee ID, 6 the package ID (empty when none), 8 the quantity, 9 the SI
                ' flag, and 10 and 11 are percentages.
                objReader.Read()
                'PRIMA COLONNA
                DataGridView1.Item(0, I).Value = objReader(0)

                'SECONDA COLONNA 
                If Integer.TryParse(objReader(3).ToString, numeroselezionato) Then
                    ' The service's description and price are loaded before the existence check.
                    ' When the service is gone the table is empty and its Read returns False, but
                    ' the removed-service branch never reads it.
                    stringaMySql_5 = "SELECT Descrizione,Prezzo FROM ServiziOLD WHERE ID=" & objReader(3) & ""
                    Dim objCommand_5 As MySqlCommand = New MySqlCommand(stringaMySql_5, objConnection)
                    ' Read into a table too, so that the counts and package lookups below can use
                    ' the same connection.
                    Dim src_5 As MySqlDataReader = objCommand_5.ExecuteReader()
                    Dim tab_5 As New DataTable
                    tab_5.Load(src_5)
                    src_5.Close()
                    Dim objReader_5 As DataTableReader = tab_5.CreateDataReader
                    objReader_5.Read()
                    ' inizio codice aggiunta per vedere se servizio cancellato 
                    If objReader(6).ToString = "" Then
                        stringaMySql_5 = "SELECT count(*) FROM ServiziOLD WHERE ID=" & objReader(3) & ""
                        Dim objCmd_00 As MySqlCommand = New MySqlCommand(stringaMySql_5, objConnection)
                        Dim dr_00 As MySqlDataReader = objCmd_00.ExecuteReader()
                        Dim nservizi As Integer
                        dr_00.Read()
                        nservizi = dr_00(0)
                        dr_00.Close()
                        If nservizi > 0 Then
                            DataGridView1.Item(1, I).Value = objReader_5(0).ToString


                            ' Amount = quantity × (price − price·c11/100 +
                            ' (price·c11/100)·c10/100), so the column 11 percentage is taken off
                            ' and column 10 percent of that discount is added back. Example: price
                            ' 50, c11 20, c10 50 and quantity 2 give 2 × (50 − 10 + 5) = 90.
                            DataGridView1.Item(5, I).Value = objReader(8) * (objReader_5(1) - (objReader_5(1) / 100 * objReader(11)) + ((objReader_5(1) / 100 * objReader(11)) / 100 * objReader(10)))

                        Else
                            DataGridView1.Item(1, I).Value = "Servizio rimosso"

                            DataGridView1.Item(5, I).Value = 0

                        End If
                        'fine codice aggiunta per vedere se servizio cancellato 
                    Else
                        ' A package replaces the normal pricing: ABBOMANENTO rows cost 0, and
                        ' SCONTO rows take the package's Sconto percentage off the service price.
                        ' Any other Modo leaves grid columns 1 and 5 unset. The row turns green in
                        ' every case.
                        Dim stringaSQL_10 As String = "SELECT Modo,Prezzo,Sconto FROM Pacchetti WHERE ID=@ID"
                        Dim CMD_10 As MySqlCommand = New MySqlCommand(stringaSQL_10, objConnection)
                        CMD_10.Parameters.AddWithValue("@ID", objReader(6))
                        Dim DR_10 As MySqlDataReader = CMD_10.ExecuteReader()
                        DR_10.Read()
                        Select Case DR_10(0)
                            Case "ABBOMANENTO"
                                DataGridView1.Item(1, I).Value = objReader_5(0).ToString
                                DataGridView1.Item(5, I).Value = 0
                            Case "SCONTO"
                                DataGridView1.Item(1, I).Value = objReader_5(0).ToString
                                DataGridView1.Item(5, I).Value = objReader(8) * (objReader_5(1) - (objReader_5(1) / 100 * DR_10(2)))

                        End Select
                        DR_10.Close()
                        DataGridView1.Rows(I).DefaultCellStyle.ForeColor = Color.Green


                    End If
                    objReader_5.Close()
                    DataGridView1.Item(4, I).Value = objReader(8)
                End If

                ' Table20 items use the same pricing, with CampoA3 as the description and CampoV2
                ' as the price, but they skip the removed-item check. If both row columns 3 and 4
                ' parse as integers, this branch overwrites the service values.
                If Integer.TryParse(objReader(4).ToString, numeroselezionato) Then
                    stringaMySql_5 = "SELECT CampoA3,CampoV2 FROM Table20 WHERE Codice='" & objReader(4).ToString & "'"
                    Dim objCommand_5 As MySqlCommand = New MySqlCommand(stringaMySql_5, objConnection)
                    Dim src_5 As MySqlDataReader = objCommand_5.ExecuteReader()
                    Dim tab_5 As New DataTable
                    tab_5.Load(src_5)
                    src_5.Close()
                    Dim objReader_5 As DataTableReader = tab_5.CreateDataReader
                    objReader_5.Read()
                    If objReader(6).ToString = "" Then
                        DataGridView1.Item(1, I).Value = objReader_5(0).ToString
                        DataGridView1.Item(5, I).Value = objReader(8) * (objReader_5(1) - (objReader_5(1) / 100 * objReader(11)) + ((objReader_5(1) / 100 * objReader(11)) / 100 * objReader(10)))


                    Else
                        stringaMySql_5 = "SELECT Modo,Prezzo,Sconto FROM Pacchetti WHERE ID=@ID"
                        Dim objCommand_10 As MySqlCommand = New MySqlCommand(stringaMySql_5, objConnection)
                        objCommand_10.Parameters.AddWithValue("@ID", objReader(6))
                        Dim objReader_10 As MySqlDataReader = objCommand_10.ExecuteReader()
                        objReader_10.Read()
                        Select Case objReader_10(0)
                            Case "ABBOMANENTO"
                                DataGridView1.Item(1, I).Value = objReader_5(0).ToString
                                DataGridView1.Item(5, I).Value = 0
                            Case "SCONTO"
                                DataGridView1.Item(1, I).Value = objReader_5(0).ToString
                                DataGridView1.Item(5, I).Value = objReader(8) * (objReader_5(1) - (objReader_5(1) / 100 * objReader_10(2)))


                        End Select
                        objReader_10.Close()
                        DataGridView1.Rows(I).DefaultCellStyle.ForeColor = Color.Green
                    End If
                    objReader_5.Close()
                    DataGridView1.Item(4, I).Value = objReader(8)
                End If
                ' Row column 5 is the Dipendenti ID, whose surname and name fill grid column 3.
                stringaMySql_5 = "SELECT Cognome, Nome FROM Dipendenti WHERE ID=@ID"
                Dim objCommand_2 As MySqlCommand = New MySqlCommand(stringaMySql_5, objConnection)
                objCommand_2.Parameters.AddWithValue("@ID", objReader(5))
                Dim objReader_2 As MySqlDataReader = objCommand_2.ExecuteReader()
                objReader_2.Read()
                DataGridView1.Item(3, I).Value = objReader_2(0).ToString & " " & objReader_2(1).ToString
                objReader_2.Close()
                ' For administrators, rows flagged SI turn blue if they were green (package rows)
                ' and red otherwise, so one colour shows both facts.
                If Principale.TextBox1.Text = "Amministratore" And objReader(9).ToString = "SI" Then
                    If DataGridView1.Rows(I).DefaultCellStyle.ForeColor = Color.Green Then
                        DataGridView1.Rows(I).DefaultCellStyle.ForeColor = Color.Blue
                    Else : DataGridView1.Rows(I).DefaultCellStyle.ForeColor = Color.Red
                    End If
                End If

            Next
            objReader.Close()
        End If
        Finally
        ' Closing the connection also closes a reader an error left open.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End Try

    End Sub


    Private Sub zSchedaCliente_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ControlloModuloSMS()

    End Sub
    ''' <summary>
    ''' Button41 is usable only when Principale.TextBoxSMS holds anything other than "0".
    ''' </summary>
    Private Sub ControlloModuloSMS()
        If Principale.TextBoxSMS.Text = "0" Then Button41.Enabled = False Else Button41.Enabled = True

    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub


    ''' <summary>
    ''' Prepares a new entry: it enables and clears the entry fields, enables Button9, and disables
    ''' Button8 and Button3.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        attivacampi()
        cancellacampi()
        Button9.Enabled = True
        Button8.Enabled = False
        Button3.Enabled = False
    End Sub

    ''' <summary>
    ''' Enables the same set of fields that cancellacampi resets.
    ''' </summary>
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
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        cancellacampi()
    End Sub
    ''' <summary>
    ''' Resets each entry field to empty, unchecked or today's date, without changing which fields
    ''' are enabled.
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
    ''' <summary>
    ''' A time must be chosen in ComboBox2 before saving. After salvanuono runs, DataGridView4 is
    ''' cleared and refilled through riempilistaappuntamenti.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button9.Click
        If Not ComboBox2.Text = "" Then
            salvanuono()
            DataGridView4.Rows.Clear()
            riempilistaappuntamenti()
        Else
            MsgBox("Prima di salvare è necessario selezionare un orario.", MsgBoxStyle.Exclamation)
        End If

    End Sub




End Class
