Imports System.Data.OleDb

Partial Public Class SchedaLavoro
    Inherits System.Windows.Forms.Form

    Private FondoCassa As Double
    Private Incasso As Double
    Private Contanti As Double
    Private Carta As Double
    Private Assegni As Double

    '¦««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««
    ' parte dedicata alle variabili dichiarate a livello generale del modulo                                                                                                                                                                    '
    '¦««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««

#Region "Dichiarazioni"

#End Region

    '¦««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««
    ' metodo per eseguire il salvataggio della situazione del negozio a fine serata                                                                                                                                                            '
    '¦««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««
    Private Sub SalvaSituazione()

        ' variabili usate nel metodo
        Dim StrSql As String
        ' Saves the sheet for the date in DateTimePicker2. An existing sheet for that date is
        ' deleted with all its content rows and written again from the current grids and fields. A
        ' new date gets a plain insert.
        Dim CmdSql As OleDbCommand
        Dim DataSql As String
        Dim Leggi As OleDbDataReader
        Dim IDSL As Integer
        Dim Checkx As String
        Dim conta1 As Integer

        ' imposto la variabile del servizio convenzionato
        ' come No, compilerï¿½ poi se ï¿½ stato sottoposto
        ' ad un cliente convenzionato come Si
        Checkx = "NO"

        ' imposto il valore dell'ID scheda lavoro di
        ' 0 in maniera da trovare il numero in tempo reale
        IDSL = 0

        ' Month, day and year are joined with "/" and no zero padding. For example, month 3 and
        ' day 7 give "3/7/" followed by the year. The same string is quoted as text in every
        ' lookup and insert, so a sheet is only found again when its Data text matches this exact
        ' form.
        DataSql = DateTimePicker2.Value.Month & "/" & DateTimePicker2.Value.Day & "/" & DateTimePicker2.Value.Year

        ' controllo/aapertura database
        If objConnection.State = ConnectionState.Closed Then
            ' The connection is opened only if it is closed and is closed again at the end. Only
            ' the replacement of an existing sheet runs in a transaction; on a new date a failing
            ' command stops the method with earlier inserts applied and the connection still open.
            objConnection.Open()
        End If

        ' controllo l'esistenza della scheda
        StrSql = "SELECT count(*) FROM SchedeLavoro WHERE Data='" & DataSql & "'"
        CmdSql = New OleDbCommand(StrSql, objConnection)
        Leggi = CmdSql.ExecuteReader
        Leggi.Read()
        ' Any count above zero means a sheet for this date already exists. Its content is then
        ' replaced rather than added to.
        conta1 = Leggi.Item(0)
        Leggi.Close()

        ' se la scheda esiste controllo l'ID della stessa in maniera da poterla cancellare ed inserirne una nuova
        If conta1 > 0 Then

            ' in seguito all'apertura della scheda poiï¿½ reinserire tutti i campi in maniera da non perdere tempo
            ' inserendo nuovamente tutti i dati di nuovo

            ' ottengo dunque l'ID della scheda lavoro
            StrSql = "SELECT ID FROM SchedeLavoro WHERE Data='" & DataSql & "'"
            CmdSql = New OleDbCommand(StrSql, objConnection)
            Leggi = CmdSql.ExecuteReader
            Leggi.Read()
            ' Only the first row is read, so one sheet per date is assumed. If there are further
            ' rows with the same date, they and their content rows stay in place.
            IDSL = Leggi.Item(0)
            Leggi.Close()

            ' ed elimino la scheda lavoro tutta intera cosï¿½ da reinserire il tutto in maniera pulita
            ' la struttura della scheda non mi permette di risalire per ogni campo allï¿½ID corrispondente
            ' quindi la ho strutturata in maniera tale da permettere questa operazione

            ' cancellazione scheda
            Dim Trans As OleDbTransaction = objConnection.BeginTransaction()
            Try
            StrSql = "DELETE * FROM SchedeLavoro WHERE ID=" & IDSL & ""
            ' IDSL is kept in a variable, so the content tables below can still be cleared by
            ' SchedaLavoro after the head row is gone. All six deletes must run before the
            ' reinsert, because the new head row gets a different ID.
            Dim c1 As New OleDb.OleDbCommand(StrSql, objConnection, Trans)
            Dim y1 As OleDbDataAdapter
            y1 = c1.ExecuteScalar

            ' cancellazione contenuto attesa cliente
            StrSql = "DELETE * FROM ContenutoLavoroAttesa WHERE SchedaLavoro=" & IDSL
            Dim c2 As New OleDb.OleDbCommand(StrSql, objConnection, Trans)
            Dim y2 As OleDbDataAdapter
            y2 = c2.ExecuteScalar

            ' cancellazione contenuto lavoro in lavorazione
            StrSql = "DELETE * FROM ContenutoLavoroLavorazione WHERE SchedaLavoro=" & IDSL
            Dim c3 As New OleDb.OleDbCommand(StrSql, objConnection, Trans)
            Dim y3 As OleDbDataAdapter
            y3 = c3.ExecuteScalar

            ' cancellazione contenuto resoconto
            StrSql = "DELETE * FROM ContenutoLavoroResoconto WHERE SchedaLavoro=" & IDSL
            Dim c4 As New OleDb.OleDbCommand(StrSql, objConnection, Trans)
            Dim y4 As OleDbDataAdapter
            y4 = c4.ExecuteScalar

            ' cancellazione contenuto lavoro resoconto servizi
            StrSql = "DELETE * FROM ContenutoLavoroResocontoServizi WHERE SchedaLavoro=" & IDSL
            Dim c5 As New OleDb.OleDbCommand(StrSql, objConnection, Trans)
            Dim y5 As OleDbDataAdapter
            y5 = c5.ExecuteScalar

            ' cancellazione contenuto lavoro resoconto prodotti
            StrSql = "DELETE * FROM ContenutoLavoroResocontoProdotti WHERE SchedaLavoro=" & IDSL
            Dim c6 As New OleDb.OleDbCommand(StrSql, objConnection, Trans)
            Dim y6 As OleDbDataAdapter
            y6 = c6.ExecuteScalar

            ' reinserimento della parte base della scheda
            StrSql = "INSERT INTO SchedeLavoro (Data,FondoCassa,Incasso,Contanti,Carta,Assegni) VALUES ('" & DataSql & "','" & FondoCassa & "','" & Incasso & "','" & Contanti & "','" & Carta & "','" & Assegni & "')"
            Dim c7 As New OleDb.OleDbCommand(StrSql, objConnection, Trans)
            Dim y7 As OleDbDataAdapter
            y7 = c7.ExecuteScalar

            ' inserimento dell'ID della scheda inserita precedentemente
            StrSql = "SELECT ID FROM SchedeLavoro WHERE Data='" & DataSql & "'"
            Dim com1 As New OleDbCommand(StrSql, objConnection, Trans)
            Dim r1 As OleDbDataReader
            r1 = com1.ExecuteReader
            r1.Read()
            IDSL = r1.Item(0)
            r1.Close()

            ' se il datagridview del contenuto attesa cliente contiene almeno una riga procedo con il salvataggio dei dati
            If DataGridView3.RowCount > 0 Then
                ' per tutta la lunghezza della datagridview eseguo l'istruzione che ï¿½ necessaria al salvataggio
                For conta4 As Integer = 0 To DataGridView3.RowCount - 1
                ' costruzione dell'istruzione da inviare a SQL
                StrSql = "INSERT INTO ContenutoLavoroAttesa (SchedaLavoro,IDCliente) VALUES (" & IDSL & ",?)"
                ' ottengo i dati
                Dim c8 As New OleDb.OleDbCommand(StrSql, objConnection, Trans)
                ' Column 0 of the waiting list holds the customer ID. IDSL is placed directly in
                ' the text, and only the customer ID is a parameter.
                c8.Parameters.AddWithValue("?", DataGridView3.Item(0, conta4).Value)
                Dim y8 As OleDbDataAdapter
                y8 = c8.ExecuteScalar
                ' chiudo il ciclo
                Next
            End If

            ' se il datagridview del contenuto lavorazione contiene almeno una riga procedo con il salvataggio dei dati
            If DataGridView1.RowCount > 0 Then
                    ' per tutta la lunghezza della datagridview eseguo l'istruzione che ï¿½ necessaria al salvataggio
                    For conta5 As Integer = 0 To DataGridView1.RowCount - 1
                ' costruzione dell'istruzione da inviare a SQL
                StrSql = "INSERT INTO ContenutoLavoroLavorazione (SchedaLavoro,IDCliente,IDServizio,IDProdotto,IDOperatore) VALUES (" & IDSL & ",?,?,?,?)"
                        ' ottengo i dati
                        Dim c10 As New OleDb.OleDbCommand(StrSql, objConnection, Trans)
                        ' OleDb binds "?" placeholders by position, not by name. Grid columns 0,
                        ' 2, 4 and 6 therefore land in IDCliente, IDServizio, IDProdotto and
                        ' IDOperatore in that order, and reordering these calls would swap the
                        ' stored IDs.
                        c10.Parameters.AddWithValue("?", DataGridView1.Item(0, conta5).Value)
                        c10.Parameters.AddWithValue("?", DataGridView1.Item(2, conta5).Value)
                        c10.Parameters.AddWithValue("?", DataGridView1.Item(4, conta5).Value)
                        c10.Parameters.AddWithValue("?", DataGridView1.Item(6, conta5).Value)
                        Dim y10 As OleDbDataAdapter
                        y10 = c10.ExecuteScalar
                        ' chiudo il ciclo
            Next
            End If


            ' se il risoconto contiene almeno il cliente serito inserisco i dati, parte obbligatoria dell'invio
            If TextBox9.Text <> "" Then
                ' costruzione dell'istruzione da inviare a SQL
                StrSql = "INSERT INTO ContenutoLavoroResoconto (SchedaLavoro,IDCliente,IVA,SCONTO) VALUES (" & IDSL & "," & ClienteServito & "," & IVA & "," & SCONTO & ")"
                ' ottengo i dati
                Dim c9 As New OleDb.OleDbCommand(StrSql, objConnection, Trans)
                Dim y9 As OleDbDataAdapter
                y9 = c9.ExecuteScalar

                ' se il datagridview del resoconto servizi contiene almeno una riga procedo con il salvataggio dei dati
                If DataGridView5.RowCount > 0 Then
                    ' per tutta la lunghezza della datagridview eseguo l'istruzione che ï¿½ necessaria al salvataggio
                    For conta6 As Integer = 0 To DataGridView5.RowCount - 1
                        ' verifico se la casella sullï¿½id convenzionato ï¿½ stata checkata
                        ' se sï¿½ setto la variabile in si, se no in no
                        If DataGridView5.Item(1, conta6).Value = True Then
                            Checkx = "SI"
                        Else
                            Checkx = "NO"
                        End If
                        ' costruzione dell'istruzione da inviare a SQL
                        StrSql = "INSERT INTO ContenutoLavoroResocontoServizi (SchedaLavoro,IDServizio,Checkx,Prezzo) VALUES (" & IDSL & ",?,'" & Checkx & "',?)"
                        ' ottengo i dati
                        Dim c17 As New OleDb.OleDbCommand(StrSql, objConnection, Trans)
                        ' Column 0 holds the service ID and column 3 its price. The placeholders
                        ' take them in that order.
                        c17.Parameters.AddWithValue("?", DataGridView5.Item(0, conta6).Value)
                        c17.Parameters.AddWithValue("?", DataGridView5.Item(3, conta6).Value)
                        Dim y17 As OleDbDataAdapter
                        y17 = c17.ExecuteScalar

                        ' azzero il campo temp della tabella conto ABBControls
                        StrSql = "UPDATE ABBControlS SET TEMP=0 WHERE IDCliente=" & ClienteServito & " AND IDServizio=?"
                        ' ottengo i dati
                        Dim c15 As New OleDb.OleDbCommand(StrSql, objConnection, Trans)
                        c15.Parameters.AddWithValue("?", DataGridView5.Item(0, conta6).Value)
                        Dim y15 As OleDbDataAdapter
                        y15 = c15.ExecuteScalar

                    Next
                End If

                ' se il datagridview del resoconto prodotti contiene almeno una riga procedo con il salvataggio dei dati
                If DataGridView6.RowCount > 0 Then
                    ' per tutta la lunghezza della datagridview eseguo l'istruzione che ï¿½ necessaria al salvataggio
                    For conta7 As Integer = 0 To DataGridView6.RowCount - 1
                        ' verifico se la casella sullï¿½id convenzionato ï¿½ stata checkata
                        ' se sï¿½ setto la variabile in si, se no in no
                        If DataGridView6.Item(1, conta7).Value = True Then
                            Checkx = "SI"
                        Else
                            Checkx = "NO"
                        End If
                        ' costruzione dell'istruzione da inviare a SQL
                        StrSql = "INSERT INTO ContenutoLavoroResocontoProdotti (SchedaLavoro,IDProdotto,Checkx,Prezzo) VALUES (" & IDSL & ",?,'" & Checkx & "',?)"
                        ' ottengo i dati
                        Dim c16 As New OleDb.OleDbCommand(StrSql, objConnection, Trans)
                        ' Column 0 holds the product ID and column 3 its price. The placeholders
                        ' take them in that order.
                        c16.Parameters.AddWithValue("?", DataGridView6.Item(0, conta7).Value)
                        c16.Parameters.AddWithValue("?", DataGridView6.Item(3, conta7).Value)
                        Dim y16 As OleDbDataAdapter
                        y16 = c16.ExecuteScalar

                        ' azzero il campo temp della tabella conto ABBControls
                        StrSql = "UPDATE ABBControlP SET TEMP=0 WHERE IDCliente=" & ClienteServito & " AND IDServizio=?"
                        ' ottengo i dati
                        Dim c14 As New OleDb.OleDbCommand(StrSql, objConnection, Trans)
                        c14.Parameters.AddWithValue("?", DataGridView6.Item(0, conta7).Value)
                        Dim y14 As OleDbDataAdapter
                        y14 = c14.ExecuteScalar

                    Next
                End If

            End If

            Trans.Commit()
            Catch
            Trans.Rollback()
            Throw
            End Try

            ' se la scheda non esiste inserisco semplicemente i dati della scheda base e nuovamente leggo l'ID del medesima
        Else
            ' A new date needs no cleanup. The head row is written first because every content row
            ' needs its ID.
            StrSql = "INSERT INTO SchedeLavoro (Data,FondoCassa,Incasso,Contanti,Carta,Assegni) VALUES ('" & DataSql & "','" & FondoCassa & "','" & Incasso & "','" & Contanti & "','" & Carta & "','" & Assegni & "')"
            Dim c1 As New OleDb.OleDbCommand(StrSql, objConnection)
            Dim y1 As OleDbDataAdapter
            y1 = c1.ExecuteScalar


            ' inserimento dell'ID della scheda inserita precedentemente
            StrSql = "SELECT ID FROM SchedeLavoro WHERE Data='" & DataSql & "'"
            ' The new sheet is found again by date, because the insert does not return its ID.
            Dim com1 As New OleDbCommand(StrSql, objConnection)
            Dim r1 As OleDbDataReader
            r1 = com1.ExecuteReader
            r1.Read()
            IDSL = r1.Item(0)
            r1.Close()

            ' se il datagridview del contenuto attesa cliente contiene almeno una riga procedo con il salvataggio dei dati
            If DataGridView3.RowCount > 0 Then
                ' per tutta la lunghezza della datagridview eseguo l'istruzione che ï¿½ necessaria al salvataggio
                For conta8 As Integer = 0 To DataGridView3.RowCount - 1
                    ' costruzione dell'istruzione da inviare a SQL
                    StrSql = "INSERT INTO ContenutoLavoroAttesa (SchedaLavoro,IDCliente) VALUES (" & IDSL & ",?)"
                    ' ottengo i dati
                    Dim c2 As New OleDb.OleDbCommand(StrSql, objConnection)
                    c2.Parameters.AddWithValue("?", DataGridView3.Item(0, conta8).Value)
                    Dim y2 As OleDbDataAdapter
                    y2 = c2.ExecuteScalar
                    ' chiudo il ciclo
                Next
            End If

            ' se il datagridview del contenuto lavorazione contiene almeno una riga procedo con il salvataggio dei dati
            If DataGridView1.RowCount > 0 Then
                ' per tutta la lunghezza della datagridview eseguo l'istruzione che ï¿½ necessaria al salvataggio
                For conta2 As Integer = 0 To DataGridView1.RowCount - 1
                    ' costruzione dell'istruzione da inviare a SQL
                    StrSql = "INSERT INTO ContenutoLavoroLavorazione (SchedaLavoro,IDCliente,IDServizio,IDProdotto,IDOperatore) VALUES (" & IDSL & ",?,?,?,?)"
                    ' ottengo i dati
                    Dim c3 As New OleDb.OleDbCommand(StrSql, objConnection)
                    c3.Parameters.AddWithValue("?", DataGridView1.Item(0, conta2).Value)
                    c3.Parameters.AddWithValue("?", DataGridView1.Item(2, conta2).Value)
                    c3.Parameters.AddWithValue("?", DataGridView1.Item(4, conta2).Value)
                    c3.Parameters.AddWithValue("?", DataGridView1.Item(6, conta2).Value)
                    Dim y3 As OleDbDataAdapter
                    y3 = c3.ExecuteScalar
                    ' chiudo il ciclo
                Next
            End If


            ' se il risoconto contiene almeno il cliente serito inserisco i dati, parte obbligatoria dell'invio
            If TextBox9.Text <> "" Then
                ' costruzione dell'istruzione da inviare a SQL
                StrSql = "INSERT INTO ContenutoLavoroResoconto (SchedaLavoro,IDCliente,IVA,SCONTO) VALUES (" & IDSL & "," & ClienteServito & "," & IVA & "," & SCONTO & ")"
                ' ottengo i dati
                Dim c4 As New OleDb.OleDbCommand(StrSql, objConnection)
                Dim y4 As OleDbDataAdapter
                y4 = c4.ExecuteScalar

                ' se il datagridview del resoconto servizi contiene almeno una riga procedo con il salvataggio dei dati
                If DataGridView5.RowCount > 0 Then
                    ' per tutta la lunghezza della datagridview eseguo l'istruzione che ï¿½ necessaria al salvataggio
                    For conta3 As Integer = 0 To DataGridView5.RowCount - 1
                        ' verifico se la casella sullï¿½id convenzionato ï¿½ stata checkata
                        ' se sï¿½ setto la variabile in si, se no in no
                        If DataGridView5.Item(1, conta3).Value = True Then
                            Checkx = "SI"
                        Else
                            Checkx = "NO"
                        End If
                        ' costruzione dell'istruzione da inviare a SQL
                        StrSql = "INSERT INTO ContenutoLavoroResocontoServizi (SchedaLavoro,IDServizio,Checkx,Prezzo) VALUES (" & IDSL & ",?,'" & Checkx & "',?)"
                        ' ottengo i dati
                        Dim c5 As New OleDb.OleDbCommand(StrSql, objConnection)
                        c5.Parameters.AddWithValue("?", DataGridView5.Item(0, conta3).Value)
                        c5.Parameters.AddWithValue("?", DataGridView5.Item(3, conta3).Value)
                        Dim y5 As OleDbDataAdapter
                        y5 = c5.ExecuteScalar
                    Next
                End If

                ' se il datagridview del resoconto prodotti contiene almeno una riga procedo con il salvataggio dei dati
                If DataGridView6.RowCount > 0 Then
                    ' per tutta la lunghezza della datagridview eseguo l'istruzione che ï¿½ necessaria al salvataggio
                    For conta4 As Integer = 0 To DataGridView6.RowCount - 1
                        ' verifico se la casella sullï¿½id convenzionato ï¿½ stata checkata
                        ' se sï¿½ setto la variabile in si, se no in no
                        If DataGridView6.Item(1, conta4).Value = True Then
                            Checkx = "SI"
                        Else
                            Checkx = "NO"
                        End If
                        ' costruzione dell'istruzione da inviare a SQL
                        StrSql = "INSERT INTO ContenutoLavoroResocontoProdotti (SchedaLavoro,IDProdotto,Checkx,Prezzo) VALUES (" & IDSL & ",?,'" & Checkx & "',?)"
                        ' ottengo i dati
                        Dim c6 As New OleDb.OleDbCommand(StrSql, objConnection)
                        c6.Parameters.AddWithValue("?", DataGridView6.Item(0, conta4).Value)
                        c6.Parameters.AddWithValue("?", DataGridView6.Item(3, conta4).Value)
                        Dim y6 As OleDbDataAdapter
                        y6 = c6.ExecuteScalar
                    Next
                End If

            End If

        End If

        ' chiudo la connessione al database.
        If objConnection.State = ConnectionState.Open Then
            ' The connection is closed only when every command above has succeeded.
            objConnection.Close()
        End If

    End Sub

End Class
