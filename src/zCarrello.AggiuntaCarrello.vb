' This partial form class manages a customer's open cart in the Carrelli table. It adds the
' product selected in DataGridView2 as a cart line, removes one line or the whole open cart,
' checks quantities against stock and sells the cart. ADDCarrello, the two delete handlers and
' CompletaCarrello each open the shared objConnection if it is closed, run parameterized commands,
' close it and call CaricaCarrello to reload the cart. Adding and single-line removal also write a
' row to Operazioni with the user shown in Principale.TextBox6 and the employee name from
' ComboBox5. Selling needs ControlloGiacenzeCarrello to pass before Vendi processes the rows.
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class zCarrello
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds employee IDs at the same indexes as the names in ComboBox5. caricaDIPENDENTI fills
    ''' both lists, and ComboBox5_SelectedIndexChanged keeps their selections aligned.
    ''' </summary>
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' RadioButton3, RadioButton4 and RadioButton5 choose the payment mode that ADDCarrello stores
    ''' in ModPag: Contanti, Assegni or Carta.
    ''' </summary>
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' Needs DataGridView2.CurrentRow to be set, because the VAT cell and the logged product
    ''' columns are read from that row. The method looks up the goods' CODINT, chooses the cart ID,
    ''' inserts the line, logs it, reloads the cart and confirms with a message.
    ''' </summary>
    Private Sub ADDCarrello()
        Dim sql As String
        Dim objCmd As MySqlCommand
        Dim objDataAdapter As MySqlDataAdapter
        Dim sqlString As String
        Dim A8 As String = ""
        Dim A1, A2, A6, A7, A9
        Dim DATOO As String
        Dim rdrSCRC As MySqlDataReader
        Dim objCmdSCRC As MySqlCommand

        'Leggo i campi variabili e memorizzo. 

        A1 = DataGridView2.Item(0, DataGridView2.CurrentRow.Index).Value()
        ' TextBox16 holds the goods ID. It is used both for the CODINT lookup and as IDMerce of
        ' the new line.
        A2 = TextBox16.Text
        A6 = TextBox6.Text                                                              'Descrizione
        A7 = TextBox8.Text                                                              'Q.tà
        A9 = TextBox7.Text                                                              'PrezzoUnitario


        'Inizio il lavoro:

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        sql = "SELECT CODINT FROM Merce WHERE ID=@ID"

        objCmdSCRC = New MySqlCommand(sql, Me.objConnection)
        objCmdSCRC.Parameters.AddWithValue("@ID", A2)
        rdrSCRC = objCmdSCRC.ExecuteReader()
        ' The result of Read is not checked, so the ID in TextBox16 must exist in Merce before
        ' column 0 is read.
        rdrSCRC.Read()
        ' The internal code of the goods (column 1 of either product list holds their ID) becomes
        ' the CodInt of the cart line.
        A8 = rdrSCRC(0).ToString()
        rdrSCRC.Close()

        'Check box
        Dim DUE_ZERO As String = ""
        ' CheckBox6 is stored in the CH column as "S" when checked and "N" otherwise.
        If CheckBox6.Checked = True Then
            DUE_ZERO = "S"
        Else
            DUE_ZERO = "N"
        End If

        Dim objCmd1 As MySqlCommand
        Dim rdr1 As MySqlDataReader
        Dim U1, U4, U5, U6 As Integer
        Dim U3

        Dim CHV

        ' Cell 9 of the selected product row is stored as text in the Iva column.
        CHV = DataGridView2.Rows(DataGridView2.CurrentRow.Index).Cells(9).Value

        Dim PrezzoUNTT

        PrezzoUNTT = TextBox18.Text


        ' U1 is the customer ID held in ComboBox2 at its selected index. With no selection
        ' SelectedIndex is -1, Items(-1) throws, and U1 falls back to 0.
        Try
            U1 = ComboBox2.Items(ComboBox2.SelectedIndex)
        Catch ex As Exception
            U1 = 0
        End Try


        ' TextBox19 supplies the IDMagazzino of the line.
        U3 = TextBox19.Text

        ' The checks run in the order Contanti, Assegni, Carta, so a later checked button
        ' overrides an earlier one. With none checked, an empty ModPag is stored.
        Dim ModPag As String = ""
        If RadioButton3.Checked = True Then ModPag = "Contanti"
        If RadioButton4.Checked = True Then ModPag = "Assegni"
        If RadioButton5.Checked = True Then ModPag = "Carta"

        ' Chooses the cart ID U5. A customer who already has lines with Concluso=0 reuses that
        ' cart. Otherwise a new ID is the highest IDCarrello in the whole table plus one. For
        ' example, with carts 1 to 7 and none open for this customer, U5 becomes 8.
        sql = "SELECT count(*) FROM Carrelli WHERE IDCliente=@IDCliente AND Concluso=0"
        objCmd1 = New MySqlCommand(sql, objConnection)
        objCmd1.Parameters.AddWithValue("@IDCliente", U1)
        rdr1 = objCmd1.ExecuteReader()
        rdr1.Read()
        U4 = rdr1(0)
        rdr1.Close()

        If U4 > 0 Then
            ' All lines of an open cart share one IDCarrello, so the first row returned is enough.
            sql = "SELECT IDCarrello FROM Carrelli WHERE IDCliente=@IDCliente AND Concluso=0"
            objCmd1 = New MySqlCommand(sql, objConnection)
            objCmd1.Parameters.AddWithValue("@IDCliente", U1)
            rdr1 = objCmd1.ExecuteReader()
            rdr1.Read()
            U5 = rdr1(0)
            rdr1.Close()
        Else
            ' MAX over an empty table yields NULL rather than a number. The count is therefore
            ' checked first, and the empty case starts at cart 1.
            sql = "SELECT count(*) FROM Carrelli"
            objCmd1 = New MySqlCommand(sql, objConnection)
            rdr1 = objCmd1.ExecuteReader()
            rdr1.Read()
            U6 = rdr1(0)
            rdr1.Close()
            If U6 > 0 Then
                sql = "SELECT MAX(IDCarrello) FROM Carrelli"
                objCmd1 = New MySqlCommand(sql, objConnection)
                rdr1 = objCmd1.ExecuteReader()
                rdr1.Read()
                U5 = rdr1(0) + 1
                rdr1.Close()

            Else
                U5 = 1
            End If

        End If


        ' DataLista is stored as day/month/year text without leading zeros. The fifth of March
        ' becomes "5/3/" followed by the year. The log row instead formats its date through
        ' Principale.DataMySql.
        DATOO = DateTime.Today.Day & "/" & DateTime.Today.Month & "/" & DateTime.Today.Year
        sqlString = "INSERT INTO Carrelli (IDCliente,IDCarrello,IDMerce," _
        & "Descrizione,Qtà,PrezzoUn," _
        & "CodInt,CH,Iva," _
        & "DataLista,ModPag,Concluso,IDMagazzino) VALUES"

        sqlString = sqlString & " (@IDCliente,@IDCarrello,@IDMerce,"
        sqlString = sqlString & "@Descrizione,@Qta,@PrezzoUn,"
        sqlString = sqlString & "@CodInt,@CH,@Iva,"
        ' Concluso is written as the literal 0. This keeps the line in the open cart that the
        ' count, delete and MAX queries filter on.
        sqlString = sqlString & "@DataLista,@ModPag,0,@IDMagazzino)"

        objCmd = New MySqlCommand(sqlString, objConnection)
        objCmd.Parameters.AddWithValue("@IDCliente", U1)
        objCmd.Parameters.AddWithValue("@IDCarrello", U5)
        objCmd.Parameters.AddWithValue("@IDMerce", A2)
        objCmd.Parameters.AddWithValue("@Descrizione", A6.ToString())
        objCmd.Parameters.AddWithValue("@Qta", A7)
        ' The price goes to MySQL with a dot, as in zInsFatturaR: "59,90" becomes "59.90".
        objCmd.Parameters.AddWithValue("@PrezzoUn", A9.Replace(",", "."))
        objCmd.Parameters.AddWithValue("@CodInt", A8)
        objCmd.Parameters.AddWithValue("@CH", DUE_ZERO)
        objCmd.Parameters.AddWithValue("@Iva", Convert.ToString(CHV))
        objCmd.Parameters.AddWithValue("@DataLista", DATOO)
        objCmd.Parameters.AddWithValue("@ModPag", ModPag)
        objCmd.Parameters.AddWithValue("@IDMagazzino", U3)
        objDataAdapter = objCmd.ExecuteScalar

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        Dim AUTENTICATO As String
        ' The name shown in Principale.TextBox6 is recorded as Utente of the log row.
        AUTENTICATO = Principale.TextBox6.Text

        ' Apostrophes in TextBox1 and TextBox13 are doubled here and halved again after the log
        ' insert. A text that already held two apostrophes in a row comes back with one.
        TextBox1.Text = TextBox1.Text.Replace("'", "''")
        TextBox13.Text = TextBox13.Text.Replace("'", "''")


        ' The log time is built from hour and minute only, so seconds are dropped. The text holds
        ' the cart number, the description, columns 1 to 3 of the selected product row, the
        ' quantity, today's date and the employee name.
        sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,@Testo,@Utente)"


        Dim objCmd11 As MySqlCommand
        Dim objDataAdapter11 As MySqlDataAdapter
        objCmd11 = New MySqlCommand(sql, objConnection)
        objCmd11.Parameters.AddWithValue("@Data", Principale.DataMySql(Now.Date, "D"))
        objCmd11.Parameters.AddWithValue("@Ora", Principale.DataMySql(CDate(Now.Hour & ":" & Now.Minute), ""))
        objCmd11.Parameters.AddWithValue("@Testo", "Aggiunto al carrello " & U5 _
        & " il Prodotto : " & A6.ToString() & " " & DataGridView2.Item(1, DataGridView2.CurrentRow.Index).Value() _
        & "-" & DataGridView2.Item(2, DataGridView2.CurrentRow.Index).Value() _
        & "-" & DataGridView2.Item(3, DataGridView2.CurrentRow.Index).Value() _
        & " Q.tà " & TextBox8.Text & " Data " & Date.Today _
        & " Dipendente: " & ComboBox5.Text)
        objCmd11.Parameters.AddWithValue("@Utente", AUTENTICATO)
        objDataAdapter11 = objCmd11.ExecuteScalar


        TextBox1.Text = TextBox1.Text.Replace("''", "'")
        TextBox13.Text = TextBox13.Text.Replace("''", "'")

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


        ' Reloading happens after the connection is closed, so the grid shows the new line before
        ' the confirmation message.
        CaricaCarrello()
        MsgBox("Prodotto Aggiunto al Carrello!", MsgBoxStyle.Information)


    End Sub
    ''' <summary>
    ''' Fills ComboBox5 with "Cognome Nome" and ComboBox6 with the matching IDs, in surname order.
    ''' With no employees, it disables ComboBox5 and tells the user. It then opens
    ''' AnagraficaDipendenti when Principale.TextBoxiAnagrafica is "0" and zAnagraficaDipendenti
    ''' otherwise, and closes this form. Any runtime error jumps to ERR_SUB_ERR.
    ''' </summary>
    Private Sub caricaDIPENDENTI()
        On Error GoTo ERR_SUB_ERR
        ComboBox5.Items.Clear()
        ComboBox6.Items.Clear()
        Dim sqlString As String
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim objCmd1 As MySqlCommand
        Dim rdr1 As MySqlDataReader
        Dim Codice_dipendente As Integer
        sqlString = "SELECT count(*) FROM Dipendenti"
        objCmd1 = New MySqlCommand(sqlString, objConnection)
        rdr1 = objCmd1.ExecuteReader()
        rdr1.Read()
        Codice_dipendente = rdr1(0)
        rdr1.Close()

        If Codice_dipendente > 0 Then
            ComboBox5.Enabled = True
            ComboBox5.Text = ""
            sqlString = "SELECT ID,Nome,Cognome FROM Dipendenti ORDER BY Cognome"
            Dim objCmd2 As MySqlCommand
            Dim rdr2 As MySqlDataReader
            objCmd2 = New MySqlCommand(sqlString, objConnection)
            rdr2 = objCmd2.ExecuteReader()

            ' Calls Read once per counted row, so both combo boxes receive the same number of
            ' items at matching indexes.
            For LOPA1 = 0 To Codice_dipendente - 1
                rdr2.Read()
                ComboBox5.Items.Add(rdr2(2) & " " & rdr2(1))
                ComboBox6.Items.Add(rdr2(0))
            Next
            rdr2.Close()
        Else
            ComboBox5.Enabled = False
            ComboBox5.Text = "Nessun Dipendente"
            MsgBox("Prima di poter vendere la merce" & Chr(13) & "bisogna inserire almeno un Dipendente" & Chr(13) & "e quindi procedere al carico merce.", MsgBoxStyle.Information)
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            If Principale.TextBoxiAnagrafica.Text = "0" Then
                AnagraficaDipendenti.MdiParent = Principale
                AnagraficaDipendenti.Show()
            Else
                zAnagraficaDipendenti.MdiParent = Principale
                zAnagraficaDipendenti.Show()
            End If
            Me.Close()
            Exit Sub
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' Only reached when at least one employee exists. Setting index 0 raises
        ' SelectedIndexChanged, which also selects the first ID in ComboBox6.
        ComboBox5.SelectedIndex = 0

' Normal flow also reaches this label, so Err.Number 0 means nothing to do. On error the
' connection is closed, the user is told, and one line with date, hour:minute, number, Erl, form
' name and description is appended to Error.log in the startup folder.
ERR_SUB_ERR:

        If Err.Number <> 0 Then
            If objConnection.State <> ConnectionState.Closed Then
                objConnection.Close()
            End If
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString() & Chr(13) & Chr(10) & "Contattare il Fornitore del Software per segnalare l'errore.")
            'errore su file
            Dim fileName As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(fileName, Date.Now.Day.ToString() & "/" & Date.Now.Month.ToString() & "/" & Date.Now.Year.ToString() & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & Chr(13) & Chr(10))
        Else

        End If

    End Sub

    ''' <summary>
    ''' After this, the selected item of ComboBox6 is the ID of the employee chosen by name.
    ''' </summary>
    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        ComboBox6.SelectedIndex = ComboBox5.SelectedIndex
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
    End Sub

    ''' <summary>
    ''' A right click with at least one row asks for confirmation, showing cell 2 of
    ''' DataGridView1.CurrentRow, which is the row selected before the click. It then deletes that
    ''' line from the customer's open cart and logs the removal.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right And DataGridView1.Rows.Count > 0 Then

            If MsgBox("Eliminare la riga selezionata? " & Chr(13) & Chr(10) & "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value, MsgBoxStyle.YesNo) = vbYes Then
                If objConnection.State = ConnectionState.Closed Then
                    objConnection.Open()
                End If
                Dim U5 As Integer
                Dim objCmd1 As MySqlCommand
                Dim rdr1 As MySqlDataReader

                ' The newest open cart of the customer selected in ComboBox2 is taken as the cart
                ' to delete from.
                Dim sql = "SELECT MAX(IDCarrello) FROM Carrelli WHERE IDCliente=@IDCliente AND Concluso=0"
                objCmd1 = New MySqlCommand(sql, objConnection)
                objCmd1.Parameters.AddWithValue("@IDCliente", ComboBox2.Items(ComboBox2.SelectedIndex))
                rdr1 = objCmd1.ExecuteReader()
                rdr1.Read()
                U5 = rdr1(0)
                rdr1.Close()

                ' Matching on cart, customer and the line ID in cell 0 limits the delete to this
                ' one line of this open cart.
                sql = "DELETE FROM Carrelli WHERE IDCarrello=@IDCarrello AND IDCliente=@IDCliente AND ID=@ID"

                Dim objCmd As MySqlCommand
                Dim objDataAdapter As MySqlDataAdapter


                objCmd = New MySqlCommand(sql, objConnection)
                objCmd.Parameters.AddWithValue("@IDCarrello", U5)
                objCmd.Parameters.AddWithValue("@IDCliente", ComboBox2.Items(ComboBox2.SelectedIndex))
                objCmd.Parameters.AddWithValue("@ID", DataGridView1.CurrentRow.Cells(0).Value)
                objDataAdapter = objCmd.ExecuteScalar


                If objConnection.State = ConnectionState.Closed Then
                    objConnection.Open()
                End If


                Dim AUTENTICATO As String
                AUTENTICATO = Principale.TextBox6.Text

                TextBox1.Text = TextBox1.Text.Replace("'", "''")
                TextBox13.Text = TextBox13.Text.Replace("'", "''")


                sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,@Testo,@Utente)"

                Dim objCmd11 As MySqlCommand
                Dim objDataAdapter11 As MySqlDataAdapter
                objCmd11 = New MySqlCommand(sql, objConnection)
                objCmd11.Parameters.AddWithValue("@Data", Principale.DataMySql(Now.Date, "D"))
                objCmd11.Parameters.AddWithValue("@Ora", Principale.DataMySql(CDate(Now.Hour & ":" & Now.Minute), ""))
                ' The log text records the cart number, the customer name from ComboBox1 and cells
                ' 2, 1 and 3 of the removed row.
                objCmd11.Parameters.AddWithValue("@Testo", "Rimosso dal carrello " & U5 _
                & " Cliente " & ComboBox1.Text _
                & " il prodotto : " & DataGridView1.Item(2, DataGridView1.CurrentRow.Index).Value().ToString() _
                & "- ID:" & DataGridView1.Item(1, DataGridView1.CurrentRow.Index).Value() _
                & " Q.tà " & DataGridView1.Item(3, DataGridView1.CurrentRow.Index).Value() & " Data " & Date.Today _
                & " Dipendente: " & ComboBox5.Text)
                objCmd11.Parameters.AddWithValue("@Utente", AUTENTICATO)
                objDataAdapter11 = objCmd11.ExecuteScalar


                TextBox1.Text = TextBox1.Text.Replace("''", "'")
                TextBox13.Text = TextBox13.Text.Replace("''", "'")

                If objConnection.State = ConnectionState.Open Then
                    objConnection.Close()
                End If

                CaricaCarrello()


            End If
        End If
    End Sub

    ''' <summary>
    ''' Two confirmations are required. Every line with the customer's newest open cart ID is then
    ''' deleted, and unlike single-line removal no Operazioni row is written.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If MsgBox("Eliminare definitivamente l'intero carrello del cliente " & ComboBox1.Text & " ?", MsgBoxStyle.YesNo) = vbYes Then
            If MsgBox("Questa operazione non potrà essere annullata. Procedere ugualmente?", MsgBoxStyle.YesNo) = vbYes Then

                If objConnection.State = ConnectionState.Closed Then
                    objConnection.Open()
                End If
                Dim U5 As Integer
                Dim objCmd1 As MySqlCommand
                Dim rdr1 As MySqlDataReader

                Dim sql = "SELECT MAX(IDCarrello) FROM Carrelli WHERE IDCliente=@IDCliente AND Concluso=0"
                objCmd1 = New MySqlCommand(sql, objConnection)
                objCmd1.Parameters.AddWithValue("@IDCliente", ComboBox2.Items(ComboBox2.SelectedIndex))
                rdr1 = objCmd1.ExecuteReader()
                rdr1.Read()
                U5 = rdr1(0)
                rdr1.Close()

                sql = "DELETE FROM Carrelli WHERE IDCarrello=@IDCarrello AND IDCliente=@IDCliente"

                Dim objCmd As MySqlCommand
                Dim objDataAdapter As MySqlDataAdapter

                objCmd = New MySqlCommand(sql, objConnection)
                objCmd.Parameters.AddWithValue("@IDCarrello", U5)
                objCmd.Parameters.AddWithValue("@IDCliente", ComboBox2.Items(ComboBox2.SelectedIndex))
                objDataAdapter = objCmd.ExecuteScalar

                If objConnection.State = ConnectionState.Open Then
                    objConnection.Close()
                End If

                CaricaCarrello()

            End If
        End If
    End Sub

    ''' <summary>
    ''' The checks run in this order: a customer must be selected, stock must cover the cart, and
    ''' the cart must not be empty. The stock check passes on an empty grid, so the empty-cart
    ''' message still appears. After confirmation, CancProdottoSelezionato runs before Vendi.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim numrighe As Integer = 0
        numrighe = DataGridView1.RowCount
        If ComboBox2.Text = "" Then
            MsgBox("Questo carrello non è associato a nessun Cliente e quindi non può essere venduto!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        If ControlloGiacenzeCarrello() = False Then Exit Sub

        If numrighe = 0 Then
            MsgBox("Il Carrello è VUOTO e quindi non può essere venduto!", MsgBoxStyle.Exclamation)
        Else
            If MsgBox("Il Carrello del Cliente " & ComboBox1.Text & " sarà Completato e Venduto" & Chr(13) & Chr(10) & "(operazione assegnata a " & ComboBox5.Text & ")." & Chr(13) & Chr(10) & "Procedere?", MsgBoxStyle.YesNo) = vbYes Then
                CancProdottoSelezionato()
                Vendi()
            Else
                'nulla
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' For each row it sums the quantity in column 3 over all rows with the same product ID in
    ''' column 1, and compares the total with column 8. For example, product 12 in two rows with 3
    ''' and 4 against 6 in stock gives 7 &gt; 6. The total differs from the row's own 3, so the
    ''' multi-row message is shown. One row of 8 against 6 gives the first message. It returns False
    ''' at the first row that fails.
    ''' </summary>
    Public Function ControlloGiacenzeCarrello() As Boolean
        Dim esito As Boolean = True
        Dim ROWS_CARR As Integer = DataGridView1.RowCount
        Dim ID_PROD_CARR As Integer = 0
        Dim QTY_PROD_CARR As Double = 0

        For I = 0 To ROWS_CARR - 1 'EREDITA LA RIGA ATTUALMENTE LAVORATA
            ID_PROD_CARR = DataGridView1.Item(1, I).Value() 'ID Prodotto nel Carrello
            QTY_PROD_CARR = DataGridView1.Item(3, I).Value() 'Quantità richiesta del Prodotto nel Carrello
            For K = 0 To ROWS_CARR - 1 'PER OGNI RIGA CERCO SE ESISTE UNA STESSA MERCE
                If Not I = K Then
                    If ID_PROD_CARR = DataGridView1.Item(1, K).Value() Then
                        QTY_PROD_CARR = QTY_PROD_CARR + DataGridView1.Item(3, K).Value()
                    End If
                End If
            Next
            If QTY_PROD_CARR > DataGridView1.Item(8, I).Value() Then
                'se supera il carico fermati con messaggio
                If QTY_PROD_CARR = DataGridView1.Item(3, I).Value() Then
                    MsgBox("Le giacenze presenti non coprono più le quantità del carrello." & Chr(13) & Chr(10) & "Modificare per procedere.", MsgBoxStyle.Exclamation)
                Else
                    MsgBox("Le giacenze presenti non coprono più le quantità del carrello." & Chr(13) & Chr(10) & "Vi sono prodotti presenti in più righe la cui somma supera la giacenza." & Chr(13) & Chr(10) & "Modificare per procedere.", MsgBoxStyle.Exclamation)
                End If
                Return False
            End If

        Next

        Return True
    End Function

    ''' <summary>
    ''' Runs only after the stock check and the confirmation in Button2_Click. Each row index of
    ''' DataGridView1 is passed to the per-row steps. Afterwards the sale list is saved, the
    ''' customer's carts are closed and the product list is refilled.
    ''' </summary>
    Private Sub Vendi()
        For I = 0 To DataGridView1.RowCount - 1
            Call movimento(I)
            ' CALCOLASTATICO runs for a row only when controlloDUE_ZERO is 1. The other steps run
            ' for every row: the sale goes to the operator and to the customer, as zVendita does.
            If controlloDUE_ZERO = 1 Then
                Call CALCOLASTATICO(I)
            End If
            Call assegnaVENDITADip(I)
            Call assegnaVENDITACLI(I)
            Call CaricaTesseraFidelity(I)
        Next

        SalvaListaVendite()
        Call CompletaCarrello()
        RiempiListaProdotti()
        MsgBox("Carrello Confermato e Venduto.", MsgBoxStyle.OkOnly)

    End Sub

    ''' <summary>
    ''' Sets Concluso=1 on every row of the selected customer, not only the current cart ID.
    ''' Afterwards the count in ADDCarrello finds no open lines, so the next addition starts a new
    ''' cart with the highest ID plus one.
    ''' </summary>
    Private Sub CompletaCarrello()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim sql = "UPDATE Carrelli SET Concluso=1 WHERE IDCliente=@IDCliente"

        Dim objCmd As MySqlCommand
        Dim objDataAdapter As MySqlDataAdapter

        objCmd = New MySqlCommand(sql, objConnection)
        objCmd.Parameters.AddWithValue("@IDCliente", ComboBox2.Items(ComboBox2.SelectedIndex))
        objDataAdapter = objCmd.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        CaricaCarrello()

    End Sub

End Class
