' Loads the work sheet for the day chosen in DateTimePicker1 into the form, or starts a new day by
' asking for the opening cash float. It also saves the served customer, adds to the float and
' prints. CaricaSituazione counts SchedeLavoro rows for the date. If there is a match, it fills
' the cash boxes, then the waiting grid (DataGridView3), the in-service grid (DataGridView1) with
' its distinct customers (DataGridView4), and finally the summary (TextBox9, DataGridView5,
' DataGridView6). Every method shares objConnection, opening it only when closed and closing it
' before returning. They also share fields such as FondoCassa, Incasso, IVA and SCONTO, which the
' save and total routines read.
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.Data
Imports System.Data.Common
Imports System.Drawing.Printing

Partial Public Class SchedaLavoro
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by stampa from DataGridView1's row count just before printing starts, so they describe
    ''' the grid as it is at that moment.
    ''' </summary>
    Private NumeroRighe As Integer, NumPagine As Integer

    ''' <summary>
    ''' Clears every box to "0,00" and empties all five grids first, so nothing from the previously
    ''' shown day survives. Each list is loaded in two steps: a count(*) query sizes the grid with
    ''' Rows.Add, then the matching select is read row by row into indexes 0 to count-1.
    ''' </summary>
    Private Sub CaricaSituazione()
        ' giaIncassato receives the ID of the day's SchedeLavoro row. Every later query on the
        ' ContenutoLavoro tables filters on it, so it must be read before any of them run.
        Dim giaIncassato As Integer = 0, fraz As String = "NO", inserisciID As String = "", Query As String, Dati As OleDbCommand, risultato As OleDbDataReader
        ' Month first, then day, then year, with no zero padding. Both SchedeLavoro queries
        ' compare Data against this exact text, so the text form must match how that column
        ' compares.
        Dim dataString As String = DateTimePicker1.Value.Month & "/" & DateTimePicker1.Value.Day & "/" & DateTimePicker1.Value.Year

        ' Opened only if closed; the end of the method closes it again on both branches.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        TextBox17.Text = "0,00" 'fondo cassa
        TextBox18.Text = "0,00" 'incasso
        TextBox19.Text = "0,00" 'contanti
        TextBox20.Text = "0,00" 'carta
        TextBox21.Text = "0,00" 'assegni        
        DataGridView1.Rows.Clear()
        DataGridView3.Rows.Clear()
        DataGridView4.Rows.Clear()
        DataGridView5.Rows.Clear()
        DataGridView6.Rows.Clear()
        TextBox9.Text = "" 'cliente servito

        'verifichiamo se nella data selezionata è stata già definita una Scheda Lavoro
        Query = "SELECT count(*) FROM SchedeLavoro WHERE Data='" & dataString & "'"
        Dati = New OleDb.OleDbCommand(Query, objConnection)
        risultato = Dati.ExecuteReader

        Dim num As Integer

        risultato.Read()
        num = risultato(0)
        risultato.Close()

        ' A positive count loads the sheet. Read is called once, so only the first row found for
        ' the date is used.
        If num > 0 Then
            Query = "SELECT ID,FondoCassa,Incasso,Contanti,Carta,Assegni FROM SchedeLavoro WHERE Data='" & dataString & "'"
            Dati = New OleDb.OleDbCommand(Query, objConnection)
            risultato = Dati.ExecuteReader

            risultato.Read()

            ' Column 0 is the sheet ID, and it becomes the key for the waiting, in-service and
            ' summary queries below.
            giaIncassato = risultato(0)

            'fondo cassa
            FondoCassa = risultato(1)
            ' Pads the stored amount to two decimals using the comma as separator. With exactly
            ' one comma, "12,5" gets "0" to become "12,50", "12," gets "00", and "12,50" is left
            ' as is. With no comma, "12" becomes "12,00". More than one comma also falls to the
            ' ",00" branch.
            Dim Codice As String = FondoCassa
            Dim piD() As String = Split(Codice, ",")
            If UBound(piD, 1) = 1 Then
                If Codice.LastIndexOf(",") = Codice.Length - 2 Then
                    inserisciID = "0"
                ElseIf Codice.LastIndexOf(",") = Codice.Length - 1 Then
                    inserisciID = "00"
                Else
                    inserisciID = ""
                End If
            Else
                inserisciID = ",00"
            End If
            TextBox17.Text = Codice & inserisciID

            'incasso
            Incasso = risultato(2)
            ' Same two-decimal padding as the fondo cassa block, applied to the takings.
            Dim Codice2 As String = Incasso
            Dim piD2() As String = Split(Codice2, ",")
            If UBound(piD2, 1) = 1 Then
                If Codice2.LastIndexOf(",") = Codice2.Length - 2 Then
                    inserisciID = "0"
                ElseIf Codice2.LastIndexOf(",") = Codice2.Length - 1 Then
                    inserisciID = "00"
                Else
                    inserisciID = ""
                End If
            Else
                inserisciID = ",00"
            End If
            TextBox18.Text = Codice2 & inserisciID

            'contanti
            Contanti = risultato(3)
            ' Same padding rule, for the cash amount.
            Dim Codice3 As String = Contanti
            Dim piD3() As String = Split(Codice3, ",")
            If UBound(piD3, 1) = 1 Then
                If Codice3.LastIndexOf(",") = Codice3.Length - 2 Then
                    inserisciID = "0"
                ElseIf Codice3.LastIndexOf(",") = Codice3.Length - 1 Then
                    inserisciID = "00"
                Else
                    inserisciID = ""
                End If
            Else
                inserisciID = ",00"
            End If
            TextBox19.Text = Codice3 & inserisciID

            'carta
            Carta = risultato(4)
            ' Same padding rule, for the card amount.
            Dim Codice4 As String = Carta
            Dim piD4() As String = Split(Codice4, ",")
            If UBound(piD4, 1) = 1 Then
                If Codice4.LastIndexOf(",") = Codice4.Length - 2 Then
                    inserisciID = "0"
                ElseIf Codice4.LastIndexOf(",") = Codice4.Length - 1 Then
                    inserisciID = "00"
                Else
                    inserisciID = ""
                End If
            Else
                inserisciID = ",00"
            End If
            TextBox20.Text = Codice4 & inserisciID

            'assegni
            Assegni = risultato(5)
            ' Same padding rule, for the cheque amount.
            Dim Codice5 As String = Assegni
            Dim piD5() As String = Split(Codice5, ",")
            If UBound(piD5, 1) = 1 Then
                If Codice5.LastIndexOf(",") = Codice5.Length - 2 Then
                    inserisciID = "0"
                ElseIf Codice5.LastIndexOf(",") = Codice5.Length - 1 Then
                    inserisciID = "00"
                Else
                    inserisciID = ""
                End If
            Else
                inserisciID = ",00"
            End If
            TextBox21.Text = Codice5 & inserisciID

            ' The sheet reader is closed here because all five amounts have been copied into
            ' fields and boxes.
            risultato.Close()

            'lista clienti in attesa
            'verifichiamo quanti risultati ci sono

            Query = "SELECT count(*) FROM ContenutoLavoroAttesa WHERE SchedaLavoro=" & giaIncassato & ""
            Dati = New OleDb.OleDbCommand(Query, objConnection)
            risultato = Dati.ExecuteReader

            risultato.Read()
            num = risultato(0)
            risultato.Close()

            If num > 0 Then
                ' Adds num blank rows and fills them by index. This relies on DataGridView3 having
                ' been cleared above, so that index 0 is the first new row.
                DataGridView3.Rows.Add(num)
                Query = "SELECT IDCliente FROM ContenutoLavoroAttesa WHERE SchedaLavoro=" & giaIncassato & ""
                Dati = New OleDb.OleDbCommand(Query, objConnection)
                risultato = Dati.ExecuteReader

                ' For each waiting entry, column 0 gets the customer ID and column 1 the surname
                ' and name from Anagrafica, joined by a space.
                For i = 0 To num - 1
                    risultato.Read()
                    DataGridView3.Item(0, i).Value = risultato(0)
                    Query = "SELECT Cognome,Nome FROM Anagrafica WHERE ID=" & DataGridView3.Item(0, i).Value & ""
                    Dim Dati2 As OleDb.OleDbCommand = New OleDb.OleDbCommand(Query, objConnection)
                    Dim risultato2 As OleDb.OleDbDataReader = Dati2.ExecuteReader
                    risultato2.Read()
                    DataGridView3.Item(1, i).Value = risultato2(0).ToString & " " & risultato2(1).ToString
                    risultato2.Close()
                Next
                risultato.Close()
            End If

            'lista cliente attualmente sotto servizio
            'verifichiamo quanti risultati ci sono

            Query = "SELECT count(*) FROM ContenutoLavoroLavorazione WHERE SchedaLavoro=" & giaIncassato & ""
            Dati = New OleDb.OleDbCommand(Query, objConnection)
            risultato = Dati.ExecuteReader

            risultato.Read()
            num = risultato(0)
            risultato.Close()


            If num > 0 Then
                ' DataGridView1 keeps the IDs in columns 0, 2, 4 and 6 (customer, service,
                ' product, operator). The looked-up text goes in the column right after each one.
                DataGridView1.Rows.Add(num)
                Query = "SELECT IDCliente,IDServizio,IDProdotto,IDOperatore FROM ContenutoLavoroLavorazione WHERE SchedaLavoro=" & giaIncassato & ""
                Dati = New OleDb.OleDbCommand(Query, objConnection)
                risultato = Dati.ExecuteReader

                For i = 0 To num - 1
                    risultato.Read()
                    DataGridView1.Item(0, i).Value = risultato(0)
                    DataGridView1.Item(2, i).Value = risultato(1)
                    DataGridView1.Item(4, i).Value = risultato(2)
                    DataGridView1.Item(6, i).Value = risultato(3)

                    'dati cliente
                    Query = "SELECT Cognome,Nome FROM Anagrafica WHERE ID=" & DataGridView1.Item(0, i).Value & ""
                    Dim Dati2 As OleDb.OleDbCommand = New OleDb.OleDbCommand(Query, objConnection)
                    Dim risultato2 As OleDb.OleDbDataReader = Dati2.ExecuteReader
                    risultato2.Read()
                    DataGridView1.Item(1, i).Value = risultato2(0).ToString & " " & risultato2(1).ToString
                    risultato2.Close()

                    ' DataGridView4 collects each customer once, however many in-service rows they
                    ' have. The loop scans existing IDs and sets triggerinserimento on a match.
                    ' For example, rows for customers 7, 7 and 9 yield two DataGridView4 rows, 7
                    ' and 9.
                    Dim grossezza As Integer = DataGridView4.RowCount

                    If grossezza = 0 Then
                        DataGridView4.Rows.Add(1)
                        DataGridView4.Item(0, DataGridView4.RowCount - 1).Value = DataGridView1.Item(0, i).Value
                        DataGridView4.Item(1, DataGridView4.RowCount - 1).Value = DataGridView1.Item(1, i).Value
                    Else
                        Dim triggerinserimento As Integer = 0
                        For j = 0 To grossezza - 1
                            If DataGridView4.Item(0, j).Value = DataGridView1.Item(0, i).Value Then triggerinserimento = 1
                        Next
                        If triggerinserimento = 0 Then
                            DataGridView4.Rows.Add(1)
                            DataGridView4.Item(0, DataGridView4.RowCount - 1).Value = DataGridView1.Item(0, i).Value
                            DataGridView4.Item(1, DataGridView4.RowCount - 1).Value = DataGridView1.Item(1, i).Value
                        End If
                    End If

                    'dati servizio
                    If DataGridView1.Item(2, i).Value <> 0 Then
                        Try
                            Query = "SELECT Descrizione FROM Servizi WHERE ID=" & DataGridView1.Item(2, i).Value & ""
                            Dati2 = New OleDb.OleDbCommand(Query, objConnection)
                            risultato2 = Dati2.ExecuteReader
                            risultato2.Read()
                            DataGridView1.Item(3, i).Value = risultato2(0).ToString
                            risultato2.Close()
                        Catch ex As Exception
                            Query = "SELECT Descrizione FROM ServiziOLD WHERE ID=" & DataGridView1.Item(2, i).Value & ""
                            Dati2 = New OleDb.OleDbCommand(Query, objConnection)
                            risultato2 = Dati2.ExecuteReader
                            risultato2.Read()
                            DataGridView1.Item(3, i).Value = risultato2(0).ToString
                            risultato2.Close()
                        End Try

                    Else
                        DataGridView1.Item(3, i).Value = "Nessuno"
                    End If

                    'dati prodotto
                    If DataGridView1.Item(4, i).Value <> 0 Then
                        ' The product code is passed as a string parameter, so CODICE in Table20
                        ' is matched as text. A product ID of 0 skips the lookup and shows
                        ' "Nessuno".
                        Query = "SELECT CampoA3 FROM Table20 WHERE CODICE=?"
                        Dim Dati3 As OleDb.OleDbCommand = New OleDb.OleDbCommand(Query, objConnection)
                        Dati3.Parameters.AddWithValue("?", DataGridView1.Item(4, i).Value.ToString)
                        Dim risultato3 As OleDb.OleDbDataReader = Dati3.ExecuteReader
                        risultato3.Read()
                        DataGridView1.Item(5, i).Value = risultato3(0).ToString
                        risultato3.Close()
                    Else
                        DataGridView1.Item(5, i).Value = "Nessuno"
                    End If

                    'dati operatore
                    Query = "SELECT Cognome,Nome FROM Dipendenti WHERE ID=" & DataGridView1.Item(6, i).Value & ""
                    Dim Dati4 As OleDb.OleDbCommand = New OleDb.OleDbCommand(Query, objConnection)
                    Dim risultato4 As OleDb.OleDbDataReader = Dati4.ExecuteReader
                    risultato4.Read()
                    DataGridView1.Item(7, i).Value = risultato4(0).ToString & " " & risultato4(1).ToString
                    risultato4.Close()

                Next
                ' This reader is closed only after all the nested per-row lookups have finished.
                risultato.Close()

                'e infine il resoconto

                Query = "SELECT count(*) FROM ContenutoLavoroResoconto WHERE SchedaLavoro=" & giaIncassato & ""
                Dati = New OleDb.OleDbCommand(Query, objConnection)
                risultato = Dati.ExecuteReader

                risultato.Read()
                num = risultato(0)
                risultato.Close()

                If num > 0 Then
                    Query = "SELECT IDCliente,IVA,SCONTO FROM ContenutoLavoroResoconto WHERE SchedaLavoro=" & giaIncassato & ""
                    Dim Dati2 As OleDb.OleDbCommand = New OleDb.OleDbCommand(Query, objConnection)
                    Dim risultato2 As OleDb.OleDbDataReader = Dati2.ExecuteReader
                    ' Only the first summary row is read. Its customer becomes ClienteServito, and
                    ' the reader stays open until IVA and SCONTO are taken after Totali.
                    risultato2.Read()
                    DataGridView5.Rows.Clear()
                    DataGridView6.Rows.Clear()
                    ClienteServito = risultato2(0)
                    'dati cliente
                    Query = "SELECT Cognome,Nome FROM Anagrafica WHERE ID=" & ClienteServito & ""
                    Dim Dati3 As OleDb.OleDbCommand = New OleDb.OleDbCommand(Query, objConnection)
                    Dim risultato3 As OleDb.OleDbDataReader = Dati3.ExecuteReader
                    risultato3.Read()
                    ' TextBox9 shows the served customer as surname, space, name.
                    TextBox9.Text = risultato3(0).ToString & " " & risultato3(1).ToString
                    risultato3.Close()

                    Query = "SELECT count(*) FROM ContenutoLavoroResocontoServizi WHERE SchedaLavoro=" & giaIncassato & ""
                    Dim Dati4 As OleDb.OleDbCommand = New OleDb.OleDbCommand(Query, objConnection)
                    Dim risultato4 As OleDb.OleDbDataReader = Dati4.ExecuteReader

                    risultato4.Read()
                    num = risultato4(0)
                    risultato4.Close()

                    If num > 0 Then
                        ' Each service row puts the ID in column 0 and a checkbox in column 1,
                        ' ticked only when Checkx is exactly "SI". The description from Servizi
                        ' goes in column 2, and column 3 holds the price stored with the summary
                        ' row.
                        DataGridView5.Rows.Add(num)
                        Query = "SELECT IDServizio,Checkx,Prezzo FROM ContenutoLavoroResocontoServizi WHERE SchedaLavoro=" & giaIncassato & ""
                        Dim Dati7 As OleDb.OleDbCommand = New OleDb.OleDbCommand(Query, objConnection)
                        Dim risultato7 As OleDb.OleDbDataReader = Dati7.ExecuteReader
                        For i = 0 To num - 1
                            risultato7.Read()
                            ' The same fill is repeated in the Catch, with the description taken
                            ' from ServiziOLD when the Servizi lookup throws.
                            Try
                                Query = "SELECT Descrizione,Prezzo FROM Servizi WHERE ID=" & risultato7(0) & ""
                                Dim Dati5 As OleDb.OleDbCommand = New OleDb.OleDbCommand(Query, objConnection)
                                Dim risultato5 As OleDb.OleDbDataReader = Dati5.ExecuteReader
                                risultato5.Read()
                                DataGridView5.Item(0, i).Value = risultato7(0)
                                If risultato7(1).ToString = "SI" Then
                                    DataGridView5.Item(1, i).Value = True
                                Else
                                    DataGridView5.Item(1, i).Value = False
                                End If

                                DataGridView5.Item(2, i).Value = risultato5(0)
                                DataGridView5.Item(3, i).Value = risultato7(2)
                                risultato5.Close()
                            Catch ex As Exception
                                Query = "SELECT Descrizione,Prezzo FROM ServiziOLD WHERE ID=" & risultato7(0) & ""
                                Dim Dati5 As OleDb.OleDbCommand = New OleDb.OleDbCommand(Query, objConnection)
                                Dim risultato5 As OleDb.OleDbDataReader = Dati5.ExecuteReader
                                risultato5.Read()
                                DataGridView5.Item(0, i).Value = risultato7(0)
                                If risultato7(1).ToString = "SI" Then
                                    DataGridView5.Item(1, i).Value = True
                                Else
                                    DataGridView5.Item(1, i).Value = False
                                End If

                                DataGridView5.Item(2, i).Value = risultato5(0)
                                DataGridView5.Item(3, i).Value = risultato7(2)
                                risultato5.Close()
                            End Try
                        Next
                        risultato7.Close()
                    End If

                    Query = "SELECT count(*) FROM ContenutoLavoroResocontoProdotti WHERE SchedaLavoro=" & giaIncassato & ""
                    Dim Dati8 As OleDb.OleDbCommand = New OleDb.OleDbCommand(Query, objConnection)
                    Dim risultato8 As OleDb.OleDbDataReader = Dati8.ExecuteReader

                    risultato8.Read()
                    num = risultato8(0)
                    risultato8.Close()

                    If num > 0 Then
                        ' Product rows follow the service layout. Column 2 gets CampoA3 from
                        ' Table20, and column 3 keeps the price saved in
                        ' ContenutoLavoroResocontoProdotti.
                        DataGridView6.Rows.Add(num)
                        Query = "SELECT IDProdotto,Checkx,Prezzo FROM ContenutoLavoroResocontoProdotti WHERE SchedaLavoro=" & giaIncassato & ""
                        Dim Dati6 As OleDb.OleDbCommand = New OleDb.OleDbCommand(Query, objConnection)
                        Dim risultato6 As OleDb.OleDbDataReader = Dati6.ExecuteReader
                        For i = 0 To num - 1
                            risultato6.Read()
                            Query = "SELECT CampoA3,CampoV2 FROM Table20 WHERE CODICE=?"
                            Dim Dati7 As OleDb.OleDbCommand = New OleDb.OleDbCommand(Query, objConnection)
                            Dati7.Parameters.AddWithValue("?", risultato6(0).ToString)
                            Dim risultato7 As OleDb.OleDbDataReader = Dati7.ExecuteReader
                            risultato7.Read()
                            DataGridView6.Item(0, i).Value = risultato6(0)
                            If risultato6(1).ToString = "SI" Then
                                DataGridView6.Item(1, i).Value = True
                            Else
                                DataGridView6.Item(1, i).Value = False
                            End If

                            DataGridView6.Item(2, i).Value = risultato7(0)
                            DataGridView6.Item(3, i).Value = risultato6(2)
                            risultato7.Close()
                        Next
                        risultato6.Close()
                    End If

                    ' Totali runs once both summary grids are filled. IVA and SCONTO are then read
                    ' from the summary row still held by risultato2, which is closed afterwards.
                    Totali()

                    IVA = risultato2(1)
                    SCONTO = risultato2(2)

                    risultato2.Close()

                End If
            End If

        Else
            ' A new sheet starts with no takings, as its boxes show, not with those of the day shown before.
            Incasso = 0 : Contanti = 0 : Carta = 0 : Assegni = 0
            ' No sheet exists for the date, so the operator is asked for the opening float. The
            ' dot is replaced by a comma before parsing, so "50.5" is parsed as "50,5". Cancel
            ' returns an empty string, which fails the parse and sets the float to 0 with a
            ' warning.
            Dim fondo As String = ""
            fondo = InputBox("Inserire il Fondo Cassa odierno")
            If Double.TryParse(fondo.Replace(".", ","), FondoCassa) Then
            Else
                MsgBox("Valore NON corretto." & Chr(13) & "Il Fondo Cassa sarà impostato a €0.00", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
                FondoCassa = 0
            End If

            ' The float is shown as parsed, without the two-decimal padding used on the
            ' stored-sheet path.
            TextBox17.Text = FondoCassa


            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            ' The user name comes from Principale's TextBox6, with single quotes doubled so it
            ' fits inside the SQL literal.
            Dim ope As String = My.Forms.Principale.TextBox6.Text
            ope = ope.Replace("'", "''")

            ' The log time is written as hour:minute with no padding, so five past nine gives
            ' "9:5".
            Query = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Inserito primo fondo cassa di €" & TextBox17.Text & "','" & ope & "');"


            Dati = New OleDb.OleDbCommand(Query, objConnection)
            Dim risultata As OleDb.OleDbDataAdapter = Dati.ExecuteScalar()


            ' Closed here already, so the shared check at the end of the method finds it closed
            ' and does nothing.
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

        End If


        ' Final close, reached on both branches.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        ' Selecting the same item again reruns ComboBox2_SelectedIndexChanged, which reloads the stock.
        Dim ind As Integer = ComboBox2.SelectedIndex
        ' The first assignment moves to the index equal to the caret position, so the second one
        ' counts as a change. If both values are equal, neither assignment changes the index.
        ComboBox2.SelectedIndex = ComboBox2.SelectionStart
        ComboBox2.SelectedIndex = ind
    End Sub

    ''' <summary>
    ''' Order matters. Points are computed and the summary saved before anything is logged. The log
    ''' reads TextBox9 before cancella runs, and ServitoOccupato is reset to 0 last.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        calcolaPunti()
        SalvaResoconto()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim ope As String = My.Forms.Principale.TextBox6.Text
        ope = ope.Replace("'", "''")

        ' The served customer's name also has its quotes doubled, because it is concatenated into
        ' the literal.
        Dim Query As String = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Salvato Servito cliente " & TextBox9.Text.Replace("'", "''") & "','" & ope & "');"


        Dim Dati As OleDb.OleDbCommand = New OleDb.OleDbCommand(Query, objConnection)
        Dim risultata As OleDb.OleDbDataAdapter = Dati.ExecuteScalar()


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        MsgBox("Dati salvati.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
        cancella()
        ServitoOccupato = 0
    End Sub

    ''' <summary>
    ''' Adds TextBox22 to the day's cash float and logs it, as the first float is logged.
    ''' SalvaResoconto and SalvaSituazione store FondoCassa with the day's sheet.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        ' TextBox22.Text * 1 relies on Visual Basic's string-to-number conversion. Non-numeric
        ' text throws before the float changes or anything is logged.
        FondoCassa = FondoCassa + TextBox22.Text * 1
        ' Redisplays the new total with two decimals. For example, 50 plus 20,5 shows as 70,50
        ' where the decimal separator is a comma.
        TextBox17.Text = Format(FondoCassa, "0.00")
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' OleDb parameters are positional, so the four AddWithValue calls must stay in the column
        ' order Data, Ora, Testo, Utente.
        Dim Dati As New OleDb.OleDbCommand("INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (?,?,?,?)", objConnection)
        Dati.Parameters.AddWithValue("?", Now.Date)
        Dati.Parameters.AddWithValue("?", Now.Hour & ":" & Now.Minute)
        Dati.Parameters.AddWithValue("?", "Inserito fondo cassa di €" & TextBox22.Text)
        Dati.Parameters.AddWithValue("?", My.Forms.Principale.TextBox6.Text)
        Dati.ExecuteScalar()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' Cleared after logging so the next addition starts from zero.
        TextBox22.Text = "0,00"
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        stampa()
    End Sub

    ''' <summary>
    ''' Asks for confirmation, sizes the print job from DataGridView1, then sends PrintDocument1 to
    ''' the printer twice, once per copy.
    ''' </summary>
    Private Sub stampa()
        'verifica
        If MsgBox("Si desidera stampare 2 copie della fattura appena emessa?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

            'calcoliamo il numero esatto di pagine totali
            If DataGridView1.Rows.Count = 0 Then
                ' An empty grid still gives one page, with zero rows.
                NumPagine = 1
                NumeroRighe = 0
            Else
                NumeroRighe = DataGridView1.Rows.Count
                ' Rounds up to pages of 20 rows. 20 rows gives Int(1.99) = 1, 21 rows gives
                ' Int(2.04) = 2, and 40 rows gives Int(2.99) = 2.
                NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            End If

            ' The dialog is created only to hold the document and is never shown. Each Print call
            ' goes straight to the printer and raises PrintPage for each page.
            PrintPreviewDialog1 = New PrintPreviewDialog()
            PrintPreviewDialog1.Document = PrintDocument1
            PrintPreviewDialog1.Document.Print()
            PrintPreviewDialog1.Document.Print()
        End If
    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

    End Sub
End Class
