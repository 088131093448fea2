' Saves the edits made on the rental form to an existing Noleggio row through the form's shared
' OleDb connection, in three phases that run in a fixed order. First it rewrites the rotation
' chain, where rentals are linked by IDPrecedente and IDProseguo and share a BloccoNoleggio
' number, to match the previous rental now chosen in ComboBox5. Next it makes history snapshots of
' the product and its point, unless the product already is a snapshot, and returns the product
' previously on this rental to its start point. Finally it updates the rental row, links the
' chosen previous rental forward to it, takes the live product out of its point and writes an
' entry to Operazioni.
Imports System.Data.OleDb
Partial Public Class Noleggio
    Inherits System.Windows.Forms.Form

    'Modificare Noleggio
    Private Sub ModificaNoleggio()
        Dim CartaDiCredito As String
        Dim Comando As OleDbCommand
        Dim MyAdapter As OleDbDataAdapter
        Dim QueryDaEseguire As String = ""
        Dim Telefono As String
        Dim Denominazione As String
        Dim Indirizzo As String
        Dim CartaAltro As String

        'Imposto le variabili che mi serviranno per l'inserimento
        Dim IDProdottoPerStorico As Integer = 0
        ' Stays 0 when the product comes from the history table; in that case the UPDATE below
        ' leaves out IDPuntoStart, so this zero is never written.
        Dim IDPuntoPerStorico As Integer = 0
        Dim FineRotazione As Integer = 0
        Dim BloccoNoleggioPrecedente As Integer = 0
        ' Receives the IDPrecedente of the old previous rental; zero there means that rental has
        ' no predecessor of its own.
        Dim IDSecondoNoleggio As Integer = 0
        Dim IDPrecedenteAttuale As Integer
        Dim IDProseguoAttuale As Integer
        Dim CheckCommand As OleDbCommand
        Dim CheckDataReader As OleDbDataReader
        Dim CheckAdapter As OleDbDataAdapter
        Dim IDProdottoNoleggio As Integer
        Dim IDPuntoNoleggio As Integer
        Dim IDProdottoOriginale As Integer
        Dim Identificativo As String
        Dim Targa As String
        Dim Modello As String
        Dim NSerie As String
        Dim Colore As String
        Dim Descrizione As String
        Dim Immagine As String
        Dim ProdottoNumeroRef As Integer
        Dim IDPuntoProdotto As Integer
        Dim qIDProdotto As Integer
        Dim qIDPunto As Integer
        Dim IDCliente As Integer
        Dim Noleggio As Integer
        Dim Inizio As String
        Dim Fine As String
        Dim InserisciFine As Integer
        Dim IntestazioneCarta As String
        Dim NumeroCarta As String
        Dim IDPrecedente As Integer
        Dim Modalità As String
        Dim Costo As Double
        Dim Danni As Double
        Dim Nota As String
        Dim Ora1 As Integer
        Dim Min1 As Integer
        Dim Ora2 As Integer
        Dim Min2 As Integer
        Dim BloccoNoleggioNuovaRotazione As Integer
        Dim IDNoleggioModificato As Integer
        Dim BloccoNuovo As Integer
        Dim BloccoPrecedente As Integer

        ' The connection is opened only if it is closed, so a connection the caller left open is
        ' reused; this method closes it itself further down.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' Both text boxes hold the rental's links as they were loaded, with 0 meaning no link; the
        ' implicit conversion to Integer needs numeric text and fails on anything else.
        IDPrecedenteAttuale = TextBox16.Text
        IDProseguoAttuale = TextBox21.Text

        'Controllo le rotazioni
        If IDPrecedenteAttuale = 0 Then
            ' Case of a rental that had no previous one: the chain is touched only when CheckBox3
            ' is ticked and ComboBox5 holds a numeric rental ID.
            If IsNumeric(ComboBox5.Text) And CheckBox3.Checked = True Then
                If IDProseguoAttuale = 0 Then
                    ' With no continuation, the block of the edited rental (TextBox15) is read and
                    ' then written to the row whose ID is IDPrecedenteAttuale.
                    QueryDaEseguire = "SELECT BloccoNoleggio FROM Noleggio WHERE ID=" & CInt(TextBox15.Text)
                    CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)

                    CheckDataReader = CheckCommand.ExecuteReader
                    CheckDataReader.Read()
                    BloccoNoleggioPrecedente = CheckDataReader(0)
                    CheckDataReader.Close()

                    QueryDaEseguire = "UPDATE Noleggio SET BloccoNoleggio=" & BloccoNoleggioPrecedente & " WHERE ID=" & IDPrecedenteAttuale
                    CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)
                    CheckAdapter = CheckCommand.ExecuteScalar
                Else
                    ' The edited rental has continuations, so the chosen previous rental's block
                    ' decides whether that chain is moved into it.
                    QueryDaEseguire = "SELECT BloccoNoleggio FROM Noleggio WHERE ID=" & ComboBox5.Text
                    CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)

                    CheckDataReader = CheckCommand.ExecuteReader
                    CheckDataReader.Read()
                    BloccoNoleggioNuovaRotazione = CheckDataReader(0)
                    CheckDataReader.Close()

                    If Not (BloccoNoleggioNuovaRotazione = 0) Then
                        BloccoNoleggioPrecedente = BloccoNoleggioNuovaRotazione

                        ' Walks the continuation chain from IDProseguoAttuale, giving each row the
                        ' chosen block and then following its IDProseguo. Resetting the counter to
                        ' 0 on each pass means the 0 To 5 range never limits the walk, which ends
                        ' only at a row whose IDProseguo is 0. Example: for 12 -> 15 -> 0, row 12
                        ' is updated, 15 is read, row 15 is updated, 0 is read and the loop exits.
                        For Conta = 0 To 5
                            QueryDaEseguire = "UPDATE Noleggio SET BloccoNoleggio=" & BloccoNoleggioPrecedente & " WHERE ID=" & IDProseguoAttuale
                            CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)
                            CheckAdapter = CheckCommand.ExecuteScalar

                            QueryDaEseguire = "SELECT ID,IDProseguo FROM Noleggio WHERE ID=" & IDProseguoAttuale
                            CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)
                            CheckDataReader = CheckCommand.ExecuteReader

                            CheckDataReader.Read()
                            IDProseguoAttuale = CheckDataReader(1)
                            CheckDataReader.Close()

                            If IDProseguoAttuale = 0 Then
                                Exit For
                            End If
                            Conta = 0
                        Next

                    Else
                        'Blocco il Noleggio copiando il blocco dell'ultimo diventando ultimo anch'egli
                        QueryDaEseguire = "SELECT BloccoNoleggio FROM Noleggio WHERE ID=" & CInt(TextBox15.Text)
                        CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)

                        CheckDataReader = CheckCommand.ExecuteReader
                        CheckDataReader.Read()
                        BloccoNoleggioPrecedente = CheckDataReader(0)
                        CheckDataReader.Close()

                        QueryDaEseguire = "UPDATE Noleggio SET BloccoNoleggio=" & BloccoNoleggioPrecedente & ",IDProseguo=0 WHERE ID=" & IDPrecedenteAttuale 'Aggiorno l'ultimo nuovo rotazione/cambio
                        CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)
                        CheckAdapter = CheckCommand.ExecuteScalar

                    End If

                End If
            End If
        Else
            ' Case of a rental that already had a previous one; the choice in ComboBox5 is
            ' compared with the stored link.
            If IsNumeric(ComboBox5.Text) And CheckBox3.Checked = True Then
                ' The same previous rental was chosen again, so the chain stays as it is.
                If IDPrecedenteAttuale = ComboBox5.Text Then
                Else
                    'Sganciamento del prodotto
                    'Controllo se il noleggio ha o meno un proseguio alla fine, controllo in base a quello che faccio 
                    FineRotazione = 1

                    'Controllo se is tratta di un Proseguio o no
                    If IDProseguoAttuale = 0 Then
                        'Non è un proseguio allora scappo via dal ramo
                        'Tolgo il Proseguio dall'ultimo dato
                        QueryDaEseguire = "UPDATE Noleggio SET IDProseguo=0 WHERE ID=" & IDPrecedenteAttuale
                        CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)
                        CheckAdapter = CheckCommand.ExecuteScalar
                        'Lo ricercò
                        QueryDaEseguire = "SELECT ID,IDPrecedente FROM Noleggio WHERE ID=" & IDPrecedenteAttuale
                        CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)

                        CheckDataReader = CheckCommand.ExecuteReader
                        CheckDataReader.Read()
                        IDSecondoNoleggio = CheckDataReader(1) 'Se torna 0 allora il precedente non ha altri noleggi prima di sé e resta fuori da ogni catena
                        CheckDataReader.Close()
                        'Corraggio del BloccoNoleggio per il Precedente
                        If IDSecondoNoleggio = 0 Then
                            ' The old previous rental no longer points forward, and with no
                            ' predecessor it belongs to no chain, so its block number is cleared
                            ' to 0.
                            QueryDaEseguire = "UPDATE Noleggio SET BloccoNoleggio=0 WHERE ID=" & IDPrecedenteAttuale
                            CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)
                            CheckAdapter = CheckCommand.ExecuteScalar
                        End If
                        'Cerco il noleggio Bloccante, se è il primo 0 , se ha già una bloccante ne prendo il blocco e aggiungo 1 per compenzare quello tolto 
                        QueryDaEseguire = "SELECT BloccoNoleggio FROM Noleggio WHERE ID=" & ComboBox5.Text
                        CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)

                        CheckDataReader = CheckCommand.ExecuteReader
                        CheckDataReader.Read()
                        BloccoNoleggioPrecedente = CheckDataReader(0)
                        CheckDataReader.Close()

                        'Imposto il nuovo noleggio come la seconda rotazione del blocco frecciando verso il nuovo primo su quello di quello precedentemente "seconda"
                        QueryDaEseguire = "UPDATE Noleggio SET BloccoNoleggio=" & BloccoNoleggioPrecedente & " WHERE ID=" & CInt(TextBox15.Text)
                        ' The edited rental takes the new previous rental's block. It has no
                        ' continuations in this branch, so no other row needs renumbering.
                        CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)
                        CheckAdapter = CheckCommand.ExecuteScalar

                        ' This is the forward link from the new previous rental to the edited one,
                        ' matching the IDPrecedente that the main UPDATE writes further down.
                        QueryDaEseguire = "UPDATE Noleggio SET IDproseguo=" & CInt(TextBox15.Text) & " WHERE ID=" & ComboBox5.Text
                        CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)
                        CheckAdapter = CheckCommand.ExecuteScalar
                    Else
                        'è un proseguio Allora scappo dal ramo, se qui mi trovo allora sono il primo ed ho galiaffa
                        'Tolgo il Proseguio dall'ultimo dato
                        QueryDaEseguire = "UPDATE Noleggio SET IDProseguo=0 WHERE ID=" & IDPrecedenteAttuale
                        CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)
                        CheckAdapter = CheckCommand.ExecuteScalar
                        'Cerco il noleggio Bloccante, se è il primo è sicuramente zero, se no avrò il blocco da mettere sul secondo

                        QueryDaEseguire = "SELECT BloccoNoleggio FROM Noleggio WHERE ID=" & ComboBox5.Text
                        CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)

                        CheckDataReader = CheckCommand.ExecuteReader
                        CheckDataReader.Read()
                        BloccoNoleggioPrecedente = CheckDataReader(0)
                        CheckDataReader.Close()

                        If BloccoNoleggioPrecedente = 0 Then
                            'Il noleggio iniziatore scelto non è incatenato, allora non ha un blocco e nemmeno seconde rotazioni da prendere
                            QueryDaEseguire = "SELECT BloccoNoleggio FROM Noleggio WHERE ID=" & CInt(TextBox15.Text)
                            CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)

                            CheckDataReader = CheckCommand.ExecuteReader
                            CheckDataReader.Read()
                            BloccoNoleggioPrecedente = CheckDataReader(0)
                            CheckDataReader.Close()

                            ' The chosen previous rental starts no chain, so it adopts the edited
                            ' rental's existing block. The edited rental and its continuations
                            ' keep their number and gain the chosen rental in front of them.
                            QueryDaEseguire = "UPDATE Noleggio SET BloccoNoleggio=" & BloccoNoleggioPrecedente & ",IDProseguo=" & CInt(TextBox15.Text) & " WHERE ID=" & ComboBox5.Text
                            CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)
                            CheckAdapter = CheckCommand.ExecuteScalar
                        Else
                            'Il noleggio iniziatore scelto Già ha accanto unaltra rotazione da sganciare
                            QueryDaEseguire = "SELECT BloccoNoleggio FROM Noleggio WHERE ID=" & ComboBox5.Text
                            CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)

                            CheckDataReader = CheckCommand.ExecuteReader
                            CheckDataReader.Read()
                            ' The chosen rental's block is read again and incremented, so the
                            ' edited rental and its continuations move to the next number.
                            ' Example: block 4 on the chosen rental gives 5 to every row from the
                            ' edited one onward.
                            BloccoNoleggioPrecedente = CheckDataReader(0) + 1
                            CheckDataReader.Close()

                            'Setto il blocco
                            QueryDaEseguire = "UPDATE Noleggio SET BloccoNoleggio=" & BloccoNoleggioPrecedente & " WHERE ID=" & CInt(TextBox15.Text)
                            CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)
                            CheckAdapter = CheckCommand.ExecuteScalar
                            'Setto il secondo
                            QueryDaEseguire = "UPDATE Noleggio SET IDproseguo=" & CInt(TextBox15.Text) & " WHERE ID=" & ComboBox5.Text
                            CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)
                            CheckAdapter = CheckCommand.ExecuteScalar

                            'Qui devo sgranare il blocco con un do
                            For Conta1 = 0 To 5
                                'Aggiornamento
                                QueryDaEseguire = "UPDATE Noleggio SET BloccoNoleggio=" & BloccoNoleggioPrecedente & " WHERE ID=" & IDProseguoAttuale
                                ' This is the same walk as in the first branch. Each continuation
                                ' from IDProseguoAttuale onward receives BloccoNoleggioPrecedente
                                ' until an IDProseguo of 0 is read.
                                CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)
                                CheckAdapter = CheckCommand.ExecuteScalar

                                QueryDaEseguire = "SELECT ID,IDProseguo FROM Noleggio WHERE ID=" & IDProseguoAttuale
                                CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)
                                CheckDataReader = CheckCommand.ExecuteReader

                                CheckDataReader.Read()
                                IDProseguoAttuale = CheckDataReader(1)
                                CheckDataReader.Close()

                                If IDProseguoAttuale = 0 Then
                                    Exit For
                                End If
                                Conta1 = 0
                            Next

                        End If

                    End If


                End If
            Else
                'Tolgo il Proseguio dall'ultimo dato
                QueryDaEseguire = "UPDATE Noleggio SET IDProseguo=0 WHERE ID=" & IDPrecedenteAttuale
                ' The previous link was removed (box unticked or a non-numeric choice). The old
                ' previous rental loses its forward link and, if it has no predecessor, its block
                ' as well.
                CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)
                CheckAdapter = CheckCommand.ExecuteScalar
                'Lo ricercò
                QueryDaEseguire = "SELECT ID,IDPrecedente FROM Noleggio WHERE ID=" & IDPrecedenteAttuale
                CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)

                CheckDataReader = CheckCommand.ExecuteReader
                CheckDataReader.Read()
                IDSecondoNoleggio = CheckDataReader(1) 'Se torna 0 allora il precedente non ha altri noleggi prima di sé e resta fuori da ogni catena
                CheckDataReader.Close()
                'Corraggio del BloccoNoleggio per il Precedente
                If IDSecondoNoleggio = 0 Then
                    QueryDaEseguire = "UPDATE Noleggio SET BloccoNoleggio=0 WHERE ID=" & IDPrecedenteAttuale
                    CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)
                    CheckAdapter = CheckCommand.ExecuteScalar
                End If


                ' Without continuations the edited rental stands alone and gets block 0. With
                ' continuations it becomes the head of a new chain under a new block number.
                If IDProseguoAttuale = 0 Then
                    'Solo se è nuovo
                    'Metti il bloccoNoleggio a 0
                    QueryDaEseguire = "UPDATE Noleggio SET BloccoNoleggio=0 WHERE ID=" & CInt(TextBox15.Text)
                    CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)
                    CheckAdapter = CheckCommand.ExecuteScalar
                Else
                    'Trovo il maggiore dei bloccoNoleggio
                    QueryDaEseguire = "SELECT MAX(BloccoNoleggio) FROM Noleggio"
                    CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)

                    CheckDataReader = CheckCommand.ExecuteReader
                    CheckDataReader.Read()
                    ' A new block number is one above the largest in the whole table. Example: if
                    ' the highest BloccoNoleggio is 7, the edited rental and its continuations get
                    ' 8.
                    BloccoNoleggioPrecedente = CheckDataReader(0) + 1
                    CheckDataReader.Close()
                    'Lo imposto a questo noleggio come primo della rotazione
                    QueryDaEseguire = "UPDATE Noleggio SET BloccoNoleggio=" & BloccoNoleggioPrecedente & " WHERE ID=" & CInt(TextBox15.Text)
                    CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)
                    CheckAdapter = CheckCommand.ExecuteScalar
                    'Qui devo sgranare il blocco con un do
                    For Conta1 = 0 To 5
                        'Aggiornamento
                        QueryDaEseguire = "UPDATE Noleggio SET BloccoNoleggio=" & BloccoNoleggioPrecedente & " WHERE ID=" & IDProseguoAttuale
                        CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)
                        CheckAdapter = CheckCommand.ExecuteScalar

                        QueryDaEseguire = "SELECT ID,IDProseguo FROM Noleggio WHERE ID=" & IDProseguoAttuale
                        CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)
                        CheckDataReader = CheckCommand.ExecuteReader

                        CheckDataReader.Read()
                        IDProseguoAttuale = CheckDataReader(1)
                        CheckDataReader.Close()

                        If IDProseguoAttuale = 0 Then
                            Exit For
                        End If
                        Conta1 = 0
                    Next
                End If
            End If
        End If

        ' When ProdottoDaStorico is 0, TextBox4 holds an ID from the live NoleggioProdotti table
        ' and fresh snapshots are taken. Otherwise it names a NoleggioProdottiPerStorico row
        ' directly.
        If ProdottoDaStorico = 0 Then
            Try
                ' This sends the product previously on this rental back to its start point. The
                ' rental stores a snapshot ID, and that snapshot's IDprodotto leads to the live
                ' product row whose IDPunto is reset.
                QueryDaEseguire = "SELECT ID,IDprodotto,IDPuntostart FROM Noleggio WHERE ID=" & CInt(TextBox15.Text)
                CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)

                CheckDataReader = CheckCommand.ExecuteReader
                CheckDataReader.Read()
                IDProdottoNoleggio = CheckDataReader(1)
                IDPuntoNoleggio = CheckDataReader(2)
                CheckDataReader.Close()

                QueryDaEseguire = "SELECT ID,IDprodotto FROM NoleggioProdottiPerStorico WHERE ID=" & IDProdottoNoleggio
                CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)

                CheckDataReader = CheckCommand.ExecuteReader
                CheckDataReader.Read()
                IDProdottoOriginale = CheckDataReader(1)
                CheckDataReader.Close()

                QueryDaEseguire = "UPDATE NoleggioProdotti SET IDPunto=" & IDPuntoNoleggio & " WHERE ID=" & IDProdottoOriginale
                CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)
                CheckAdapter = CheckCommand.ExecuteScalar
            Catch ex As Exception
                ' Any failure in this step, for example a missing snapshot row, is swallowed once
                ' the reader is closed, and the edit carries on without returning the old product.
                If CheckDataReader IsNot Nothing AndAlso Not CheckDataReader.IsClosed Then
                    CheckDataReader.Close()
                End If
            End Try

            ' Product columns are read by position; ordinals 1 to 7 must match the fields copied
            ' into the snapshot, so a change in the table's column order would shift them.
            QueryDaEseguire = "SELECT * FROM NoleggioProdotti WHERE ID=" & CInt(TextBox4.Text)
            CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)

            Try
                CheckDataReader = CheckCommand.ExecuteReader
                CheckDataReader.Read()
                Identificativo = CheckDataReader(1)
                Descrizione = CheckDataReader(6)
                Targa = CheckDataReader(2)
                Modello = CheckDataReader(3)
                NSerie = CheckDataReader(4)
                Colore = CheckDataReader(5)
                Immagine = CheckDataReader(7)
                ProdottoNumeroRef = CheckDataReader("ID")
                CheckDataReader.Close()
            Catch
                ' Unlike the step above, a failure here closes the reader and the connection and
                ' rethrows, so the rental row is not updated. The chain changes already written
                ' above stay in the database.
                If CheckDataReader IsNot Nothing AndAlso Not CheckDataReader.IsClosed Then
                    CheckDataReader.Close()
                End If
                If objConnection.State = ConnectionState.Open Then
                    objConnection.Close()
                End If
                Throw
            End Try

            ' Text fields go in as positional ? parameters, so the AddWithValue calls must follow
            ' the column order. The numeric product ID is concatenated into the text.
            QueryDaEseguire = "INSERT INTO NoleggioProdottiperStorico (Identificativo, Targa, Modello, NSerie, Colore, Descrizione, Immagine, IDProdotto)"
            QueryDaEseguire = QueryDaEseguire & " VALUES (?,?,?,?,?,?,?," & ProdottoNumeroRef & ")"
            CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)
            CheckCommand.Parameters.AddWithValue("@Identificativo", Identificativo)
            CheckCommand.Parameters.AddWithValue("@Targa", Targa)
            CheckCommand.Parameters.AddWithValue("@Modello", Modello)
            CheckCommand.Parameters.AddWithValue("@NSerie", NSerie)
            CheckCommand.Parameters.AddWithValue("@Colore", Colore)
            CheckCommand.Parameters.AddWithValue("@Descrizione", Descrizione)
            CheckCommand.Parameters.AddWithValue("@Immagine", Immagine)
            CheckAdapter = CheckCommand.ExecuteScalar

            ' The new snapshot's ID is taken as the highest ID stored for this product, which
            ' assumes IDs grow with each insert.
            QueryDaEseguire = "SELECT Max(ID) FROM NoleggioProdottiperStorico WHERE IDProdotto=" & ProdottoNumeroRef
            CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)

            CheckDataReader = CheckCommand.ExecuteReader
            CheckDataReader.Read()
            IDProdottoPerStorico = CheckDataReader(0)
            CheckDataReader.Close()

            QueryDaEseguire = "SELECT * FROM NoleggioProdotti WHERE ID=" & CInt(TextBox4.Text)
            CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)

            CheckDataReader = CheckCommand.ExecuteReader
            CheckDataReader.Read()
            ' Column 8 of the live product row is read as the point where the product currently
            ' is, and that point is what gets snapshotted.
            IDPuntoProdotto = CheckDataReader(8)
            CheckDataReader.Close()

            QueryDaEseguire = "SELECT * FROM NoleggioPunti WHERE ID=" & IDPuntoProdotto
            CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)

            CheckDataReader = CheckCommand.ExecuteReader
            CheckDataReader.Read()
            ' Name, phone and address are read from point columns 1 to 3 and go into the point
            ' snapshot in the same order.
            Denominazione = CheckDataReader(1)
            Telefono = CheckDataReader(2)
            Indirizzo = CheckDataReader(3)
            CheckDataReader.Close()

            ' As with the product, the three text values bind to the ? placeholders by position,
            ' while the point ID is concatenated.
            QueryDaEseguire = "INSERT INTO NoleggioPuntiPerStorico (Denominazione, Telefono, Indirizzo, IDPunto) VALUES (?,?,?," & IDPuntoProdotto & ")"
            CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)
            CheckCommand.Parameters.AddWithValue("@Denominazione", Denominazione)
            CheckCommand.Parameters.AddWithValue("@Telefono", Telefono)
            CheckCommand.Parameters.AddWithValue("@Indirizzo", Indirizzo)
            CheckAdapter = CheckCommand.ExecuteScalar

            QueryDaEseguire = "SELECT MAX(ID) FROM NoleggioPuntiPerStorico WHERE IDPunto=" & IDPuntoProdotto
            CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)

            CheckDataReader = CheckCommand.ExecuteReader
            CheckDataReader.Read()
            IDPuntoPerStorico = CheckDataReader(0)
            CheckDataReader.Close()
        Else
            ' The product already is a snapshot, so no new history rows are made. Its ID from
            ' TextBox4 becomes the rental's IDProdotto, and IDPuntoPerStorico stays 0.
            QueryDaEseguire = "SELECT * FROM NoleggioProdottiPerStorico WHERE ID=" & CInt(TextBox4.Text)
            CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)

            CheckDataReader = CheckCommand.ExecuteReader
            CheckDataReader.Read()
            Identificativo = CheckDataReader(1)
            Targa = CheckDataReader(2)
            Modello = CheckDataReader(3)
            NSerie = CheckDataReader(4)
            Colore = CheckDataReader(5)
            Descrizione = CheckDataReader(6)
            Immagine = CheckDataReader(7)
            ProdottoNumeroRef = CheckDataReader(8)
            CheckDataReader.Close()

            IDProdottoPerStorico = TextBox4.Text
        End If


        'Modificare Noleggio
        qIDProdotto = IDProdottoPerStorico
        qIDPunto = IDPuntoPerStorico
        ' These form values feed the UPDATE below. The implicit conversions need numeric text in
        ' TextBox8 and a whole-number value in NumericUpDown1.
        IDCliente = TextBox8.Text 'IDCliente selezionato
        Noleggio = NumericUpDown1.Value
        ' InserisciFine is fixed at 0 here, so the Fine, IDPuntoEnd, Ora2 and Min2 parts of the
        ' UPDATE are skipped and those columns keep their stored values.
        InserisciFine = 0

        ' Only space characters are trimmed at both ends; tabs and other whitespace are kept.
        IntestazioneCarta = TextBox6.Text.TrimStart(" "c).TrimEnd(" "c) 'Intestazione
        NumeroCarta = TextBox3.Text.TrimStart(" "c).TrimEnd(" "c) 'Numero di Carta

        ' The Month/Day/Year order is the form the #...# date literal in the UPDATE reads.
        ' Example: day 5 of month 3 gives "3/5/" followed by the year. The time of day is dropped.
        Inizio = DateTimePicker1.Value.Month & "/" & DateTimePicker1.Value.Day & "/" & DateTimePicker1.Value.Year
        Fine = DateTimePicker2.Value.Month & "/" & DateTimePicker2.Value.Day & "/" & DateTimePicker2.Value.Year

        IDPrecedente = 0
        ' A previous rental counts only when CheckBox3 is ticked and ComboBox5 is numeric, the
        ' same test the chain logic above used.
        If CheckBox3.Checked And IsNumeric(ComboBox5.Text) Then
            IDPrecedente = ComboBox5.Text 'Noleggio Precedente
        Else
            IDPrecedente = 0
        End If

        Modalità = "" 'Reset Modalita

        'Imposto i pulsanti della Modalità
        If RadioButton5.Checked Then
            ' The checks are independent, so if more than one button were checked the later one
            ' would win; with none checked, Modalità stays empty.
            Modalità = "Minuto"
        End If
        If RadioButton1.Checked Then
            Modalità = "Ora"
        End If
        If RadioButton2.Checked Then
            Modalità = "Giorno"
        End If
        If RadioButton3.Checked Then
            Modalità = "Mese"
        End If
        If RadioButton4.Checked Then
            Modalità = "Anno"
        End If

        ' The Decimal values of the NumericUpDown controls are converted to Double.
        Costo = NumericUpDown2.Value 'Costo
        Danni = NumericUpDown7.Value 'Danni, qui non sono sicuro dia gggiungerli al prezzo come Costo, boh


        Nota = TextBox18.Text 'Nota

        Ora1 = NumericUpDown3.Value
        Min1 = NumericUpDown4.Value
        Ora2 = NumericUpDown6.Value
        Min2 = NumericUpDown5.Value

        'Carta di credito
        CartaDiCredito = ""
        CartaAltro = ""

        ' The card type follows the same pattern. Only Altro carries the free text from TextBox27;
        ' every other choice leaves CartaAltro empty.
        If RadioButton8.Checked Then
            CartaDiCredito = "Visa"
            CartaAltro = ""
        End If
        If RadioButton9.Checked Then
            CartaDiCredito = "Maestro"
            CartaAltro = ""
        End If
        If RadioButton10.Checked Then
            CartaDiCredito = "MasterCard"
            CartaAltro = ""
        End If
        If RadioButton11.Checked Then
            CartaDiCredito = "Altro" 'Altro
            CartaAltro = TextBox27.Text 'Nota
        End If


        ' The UPDATE mixes concatenated values with four ? placeholders. OleDb binds them by
        ' position, so the AddWithValue calls below must stay in the order IntestazioneCarta,
        ' NumeroCarta, CartaAltro, Nota.
        QueryDaEseguire = "UPDATE Noleggio SET IDProdotto=" & qIDProdotto & ","
        QueryDaEseguire = QueryDaEseguire & "IDCliente=" & IDCliente & "," 'Associo al cliete scelto il noleggio
        QueryDaEseguire = QueryDaEseguire & "NumeroPersone=" & Noleggio & "," 'NumeroDiNoleggi
        QueryDaEseguire = QueryDaEseguire & "IntestazioneCarta=?," 'Intestazione
        QueryDaEseguire = QueryDaEseguire & "NumeroCarta=?," 'Numero di Carta 
        QueryDaEseguire = QueryDaEseguire & "TipoCarta='" & CartaDiCredito & "'," 'Tipo di carta
        QueryDaEseguire = QueryDaEseguire & "CartaAltro=?," 'Tipo di carta
        ' IDPuntoStart is written only when a point snapshot was made above; for a history product
        ' the stored start point is kept.
        If ProdottoDaStorico = 0 Then
            QueryDaEseguire = QueryDaEseguire & "IDPuntoStart=" & qIDPunto & "," ' Punto Noleggio Start
        End If

        QueryDaEseguire = QueryDaEseguire & "Inizio=#" & Inizio & "#," ' Inizio
        If InserisciFine = 1 Then
            QueryDaEseguire = QueryDaEseguire & "Fine=#" & Fine & "#," ' Fine
            QueryDaEseguire = QueryDaEseguire & "IDPuntoEnd=" & CInt(ComboBox7.Text) & "," ' Punto Noleggio End
        End If
        QueryDaEseguire = QueryDaEseguire & "IDPrecedente=" & IDPrecedente & "," 'NoleggioPrecedente
        QueryDaEseguire = QueryDaEseguire & "Modalità='" & Modalità & "'," ' Modalità
        ' Costo and Danni are inserted as quoted text from their default string form, so the
        ' decimal separator follows the current culture. The trailing space separates this list
        ' from WHERE or from the optional Ora2/Min2 part.
        QueryDaEseguire = QueryDaEseguire & "Costo='" & Costo & "',Nota=?,Ora1=" & Ora1 & ",Min1=" & Min1 & ",Danni='" & Danni & "' " 'Inserimento Costo,Nota e Ora,Min
        If InserisciFine = 1 Then
            QueryDaEseguire = QueryDaEseguire & ",Ora2=" & Ora2 & ",Min2=" & Min2 & " " 'Inserimento Ora,Min
        End If
        QueryDaEseguire = QueryDaEseguire & "WHERE ID=" & CInt(TextBox15.Text)

        Comando = New OleDbCommand(QueryDaEseguire, objConnection)
        Comando.Parameters.AddWithValue("@IntestazioneCarta", IntestazioneCarta)
        Comando.Parameters.AddWithValue("@NumeroCarta", NumeroCarta)
        Comando.Parameters.AddWithValue("@CartaAltro", CartaAltro)
        Comando.Parameters.AddWithValue("@Nota", Nota)
        MyAdapter = Comando.ExecuteScalar

        IDNoleggioModificato = TextBox15.Text
        Dim BloccoPrecedenteMessaggio As String = ""

        ' After the row itself is saved, the chosen previous rental is linked forward to it and
        ' the two are put in the same block.
        If IDPrecedente <> 0 Then
            QueryDaEseguire = "UPDATE Noleggio SET IDProseguo=" & IDNoleggioModificato & " WHERE ID=" & IDPrecedente
            CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)
            CheckAdapter = CheckCommand.ExecuteScalar

            QueryDaEseguire = "SELECT BloccoNoleggio FROM Noleggio WHERE ID=" & IDPrecedente
            CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)

            CheckDataReader = CheckCommand.ExecuteReader
            CheckDataReader.Read()
            BloccoPrecedente = CheckDataReader(0)
            CheckDataReader.Close()

            If BloccoPrecedente = 0 Then
                ' Esiste una bloccante fissa ma non è stato fissato il suo blocco, lo blocco e blocco il precedente su di esso
                QueryDaEseguire = "SELECT MAX(BloccoNoleggio) FROM Noleggio"
                ' The previous rental has no block yet, so both rows get a new block one above the
                ' table maximum. Example: with a maximum of 7, both the previous and the edited
                ' rental get 8.
                CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)

                CheckDataReader = CheckCommand.ExecuteReader
                CheckDataReader.Read()
                BloccoNuovo = CheckDataReader(0) + 1
                CheckDataReader.Close()

                QueryDaEseguire = "UPDATE Noleggio SET BloccoNoleggio=" & BloccoNuovo & " WHERE ID=" & IDNoleggioModificato & " OR ID=" & IDPrecedente
                CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)
                CheckAdapter = CheckCommand.ExecuteScalar
                BloccoPrecedenteMessaggio = " (Proseguo del noleggio ID:" & IDPrecedente & " Blocco:" & BloccoNuovo & ") "
            Else
                ' Otherwise the edited rental inherits the previous rental's existing block, and
                ' the message records that number.
                QueryDaEseguire = "UPDATE Noleggio SET BloccoNoleggio=" & BloccoPrecedente & " WHERE ID=" & IDNoleggioModificato
                CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)
                CheckAdapter = CheckCommand.ExecuteScalar
                BloccoPrecedenteMessaggio = " (Proseguo del noleggio ID:" & IDPrecedente & " Blocco:" & BloccoPrecedente & ") "
            End If


        End If


        If ProdottoDaStorico = 0 Then
            ' A live product that is now rented is taken out of every point by setting IDPunto to
            ' 0. The snapshot made above keeps the point it was at.
            QueryDaEseguire = "UPDATE NoleggioProdotti SET IDPunto=0 WHERE ID=" & CInt(TextBox4.Text)
            CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)
            CheckAdapter = CheckCommand.ExecuteScalar
        End If

        ' The connection is closed here and opened again just below for the log entry.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        'Inserisco Operazione
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' The user name stored with the log entry is read from TextBox6 on the main form.
        Dim PreNota As String = My.Forms.Principale.TextBox6.Text

        ' Date and time are concatenated as text. Now.Date's string form follows the current
        ' culture, and hour and minute are not zero-padded, so 9:05 is stored as 9:5.
        QueryDaEseguire = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "',?,?);"
        CheckCommand = New OleDbCommand(QueryDaEseguire, objConnection)
        ' Testo and Utente bind to the two ? placeholders in this order. The text includes the
        ' chain note built above when a previous rental was set.
        CheckCommand.Parameters.AddWithValue("@Testo", "Modificato il Noleggio ID:" & IDNoleggioModificato & " Prodotto " & TextBox5.Text & " Cliente " & TextBox2.Text & BloccoPrecedenteMessaggio)
        CheckCommand.Parameters.AddWithValue("@Utente", PreNota)
        CheckAdapter = CheckCommand.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        'Messaggio
        MsgBox("Noleggio Numero " & IDNoleggioModificato & " Modificato!", MsgBoxStyle.Information)
    End Sub

End Class
