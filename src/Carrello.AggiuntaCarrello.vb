' Manages one customer's shopping cart in the Carrelli table and records each change in the
' Operazioni log. ADDCarrello adds the product row selected in DataGridView2 to the customer's
' open cart, or to a new one. Right-clicking DataGridView1 deletes one cart line, and Button3
' deletes the whole cart. Button2 checks the customer, the stock and the row count before it asks
' for confirmation, then runs CancProdottoSelezionato and Vendi; Vendi processes each row and
' closes the customer's carts through CompletaCarrello. The methods share objConnection and take
' the customer ID from the selected item of ComboBox2, and most of them open the connection if it
' is closed and close it again before calling CaricaCarrello.
Imports System.Data.OleDb

Partial Public Class Carrello
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The code tests this field only for the values 0 and 1. At 1, ADDCarrello reads column 3 of
    ''' the Table20 row and Vendi also runs CALCOLASTATICO. At 0, ADDCarrello reads CODINT from
    ''' Merce instead.
    ''' </summary>
    Dim controlloDUE_ZERO As Integer

    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Builds one Carrelli line from the current row of DataGridView2 and several text boxes, finds
    ''' or creates the cart ID, inserts the line, writes a log entry and reloads the cart. There
    ''' must be a current row in DataGridView2, or the first lookup fails.
    ''' </summary>
    Private Sub ADDCarrello()
        Dim iva As String = ""

        Dim myCMD As OleDbCommand
        Dim myCMD2 As OleDbCommand
        Dim myCMD3 As OleDbCommand

        Dim DataIn As String
        Dim myReader As OleDbDataReader
        Dim myDA As OleDbDataAdapter
        Dim myReader3 As OleDbDataReader

        Dim idd As Integer

        Dim myDA2 As OleDbDataAdapter
        Dim nr As Integer

        Dim controlloNRCARRELLO As Integer

        Dim Descrizione As Object = DataGridView2.Item(0, DataGridView2.CurrentRow.Index).Value
        Dim Q As Object
        Dim Codice4 As Object = TextBox16.Text
        Dim Codice2 As Object
        Codice2 = TextBox6.Text


        Dim Codice3 As Object
        Codice3 = TextBox8.Text

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()

        End If

        Q = TextBox7.Text

        Dim mysql As String

        'assegno a iva l'iva della merce selezionata
        mysql = "SELECT * FROM Table20 WHERE ID=?"
        ' Without the stock table (Table19 '2.0') column 0 of the list holds the goods' ID: the
        ' internal code is read from the goods (Merce), as zCarrello does.
        If controlloDUE_ZERO = 0 Then mysql = "SELECT CODINT FROM Merce WHERE ID=?"
        myCMD3 = New OleDbCommand(mysql, objConnection)
        ' Column 0 of the selected list row is the key for whichever table the previous step
        ' chose.
        myCMD3.Parameters.AddWithValue("?", DataGridView2.Item(0, DataGridView2.CurrentRow.Index).Value)
        myReader3 = myCMD3.ExecuteReader

        myReader3.Read()
        ' With controlloDUE_ZERO = 1 this takes column 3 of the Table20 row, and otherwise column
        ' 0, which is CODINT from the Merce query. Either way the value goes to the CodInt column
        ' of the insert below.
        iva = myReader3.Item(If(controlloDUE_ZERO = 1, 3, 0)).ToString
        myReader3.Close()
        'finefine assegnazione iva****
        Dim ch As String = ""

        ' The CH column stores "S" or "N" depending on CheckBox6.
        If CheckBox6.Checked = True Then
            ch = "S"
        Else
            ch = "N"
        End If

        Dim Pr As Object

        ' Cell 9 of the selected row is bound to the Iva column of the insert, not to a price.
        Pr = DataGridView2.Rows(DataGridView2.CurrentRow.Index).Cells(9).Value

        Dim Codice1 As Object
        Codice1 = TextBox18.Text

        Dim Codice10 As Integer
        ' If ComboBox2 has no selection, SelectedIndex is -1, the Items lookup throws, and the
        ' customer ID falls back to 0.
        Try
            Codice10 = ComboBox2.Items.Item(ComboBox2.SelectedIndex)
        Catch ex As Exception
            Codice10 = 0
        End Try

        Dim Codice11 As Object
        Codice11 = TextBox19.Text

        Dim ModalitaPagamento As String = ""
        ' If no radio button is checked, the payment mode stays an empty string.
        If RadioButton3.Checked = True Then ModalitaPagamento = "Contanti"
        If RadioButton4.Checked = True Then ModalitaPagamento = "Assegni"
        If RadioButton5.Checked = True Then ModalitaPagamento = "Carta"

        ' Counts the customer's open lines (Concluso=0), which tells whether an open cart already
        ' exists for this customer.
        mysql = "SELECT count(*) FROM Carrelli WHERE IDCliente=? AND Concluso=0"
        myCMD = New OleDbCommand(mysql, objConnection)
        myCMD.Parameters.AddWithValue("?", ComboBox2.Items.Item(ComboBox2.SelectedIndex))
        myReader = myCMD.ExecuteReader
        myReader.Read()
        controlloNRCARRELLO = myReader.Item(0)
        myReader.Close()

        If controlloNRCARRELLO > 0 Then

            ' Reuses the ID from the first open line returned for the customer, so new products
            ' join that cart.
            mysql = "SELECT IDCarrello FROM Carrelli WHERE IDCliente=? AND Concluso=0"
            myCMD3 = New OleDbCommand(mysql, objConnection)
            myCMD3.Parameters.AddWithValue("?", ComboBox2.Items.Item(ComboBox2.SelectedIndex))
            myReader3 = myCMD3.ExecuteReader
            myReader3.Read()
            idd = myReader3.Item(0)
            myReader3.Close()


        Else


            ' Checks that the table is not empty before taking MAX, because MAX over no rows gives
            ' NULL and adding 1 to it would fail. For example, if the highest existing IDCarrello
            ' is 41, the new cart gets 42; if the table is empty, it gets 1.
            mysql = "SELECT count(*) FROM Carrelli"
            myCMD3 = New OleDbCommand(mysql, objConnection)
            myReader3 = myCMD3.ExecuteReader
            myReader3.Read()

            nr = myReader3.Item(0)
            myReader3.Close()
            If nr > 0 Then
                mysql = "SELECT MAX(IDCarrello) FROM Carrelli"
                Dim myCMD4 As OleDbCommand = New OleDbCommand(mysql, objConnection)
                Dim myReader4 As OleDbDataReader = myCMD4.ExecuteReader

                myReader4.Read()

                idd = myReader4.Item(0) + 1
                myReader4.Close()
            Else
                idd = 1
            End If

        End If

        ' Builds day/month/year with no zero padding, so a single-digit day or month is written as
        ' one digit.
        DataIn = String.Concat(Date.Today.Day, "/",
                        Date.Today.Month, "/",
                        Date.Today.Year)
        'fine data

        mysql = "INSERT INTO Carrelli (IDCliente,IDCarrello,IDMerce,"
        mysql = mysql & "Descrizione,Qtà,PrezzoUn,"
        mysql = mysql & "CodInt,CH,Iva,"
        mysql = mysql & "DataLista,ModPag,Concluso,IDMagazzino) VALUES"
        mysql = mysql & " (?,?,?,"
        mysql = mysql & "?,?,?,"
        mysql = mysql & "?,?,?,"
        mysql = mysql & "?,?,0,?)"

        ' OleDb binds the "?" markers by position, so the AddWithValue calls below must follow the
        ' column list exactly. In order they supply customer, cart, TextBox16, TextBox6, TextBox8,
        ' TextBox7, the CodInt value, CH, cell 9, date and payment mode, then TextBox19 for
        ' IDMagazzino; Concluso is the literal 0.
        myCMD = New OleDbCommand(mysql, objConnection)
        myCMD.Parameters.AddWithValue("?", Codice10)
        myCMD.Parameters.AddWithValue("?", idd)
        myCMD.Parameters.AddWithValue("?", Codice4)
        myCMD.Parameters.AddWithValue("?", Codice2)
        myCMD.Parameters.AddWithValue("?", Codice3)
        myCMD.Parameters.AddWithValue("?", Q)
        myCMD.Parameters.AddWithValue("?", iva)
        myCMD.Parameters.AddWithValue("?", ch)
        myCMD.Parameters.AddWithValue("?", Pr)
        myCMD.Parameters.AddWithValue("?", DataIn)
        myCMD.Parameters.AddWithValue("?", ModalitaPagamento)
        myCMD.Parameters.AddWithValue("?", Codice11)
        myDA = myCMD.ExecuteScalar

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()

        End If

        ' The user name written to the log comes from TextBox6 of the Principale form.
        Dim Pathient As String = My.Forms.Principale.TextBox6.Text

        TextBox1.Text = TextBox1.Text.Replace("'", "''")
        TextBox13.Text = TextBox13.Text.Replace("'", "''")


        ' Ora is hour and minute joined with no padding, so nine hours and five minutes is logged
        ' as 9:5.
        mysql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (?,?,?,?)"
        myCMD2 = New OleDbCommand(mysql, objConnection)
        myCMD2.Parameters.AddWithValue("?", CStr(Now.Date))
        myCMD2.Parameters.AddWithValue("?", Now.Hour & ":" & Now.Minute)
        ' The log text uses the cart ID and the description, takes columns 1 to 3 of the selected
        ' list row, and adds the quantity from TextBox8 and the employee shown in ComboBox5.
        myCMD2.Parameters.AddWithValue("?", "Aggiunto al carrello " & idd & " il Prodotto : " &
                                            Codice2.ToString & " " & DataGridView2.Item(1, DataGridView2.CurrentRow.Index).Value & "-" & DataGridView2.Item(2, DataGridView2.CurrentRow.Index).Value & "-" & DataGridView2.Item(3, DataGridView2.CurrentRow.Index).Value &
                                            " Q.tà " &
                                            TextBox8.Text &
                                            " Data " & Date.Today.Date & " Dipendente: " &
                                            ComboBox5.Text)
        myCMD2.Parameters.AddWithValue("?", Pathient)
        myDA2 = myCMD2.ExecuteScalar

        TextBox1.Text = TextBox1.Text.Replace("''", "'")
        TextBox13.Text = TextBox13.Text.Replace("''", "'")

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' The connection is closed before the cart grid is reloaded and the confirmation message
        ' is shown.
        CaricaCarrello()

        MsgBox("Prodotto Aggiunto al Carrello!", MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Fills ComboBox5 with "surname name" and ComboBox6 with the matching IDs, in the same order,
    ''' so one index selects the same employee in both. If there are no employees, it warns the
    ''' user, opens an employee form and closes this form.
    ''' </summary>
    Private Sub caricaDIPENDENTI()

        ' Any runtime error jumps to the logging block at the end of the method instead of
        ' propagating.
        On Error GoTo ErrorHandler
        Dim mysql As String
        ComboBox5.Items.Clear()
        ComboBox6.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim myCMD As OleDbCommand
        Dim myCMD2 As OleDbCommand

        mysql = "SELECT count(*) FROM Dipendenti"
        myCMD = New OleDbCommand(mysql, objConnection)
        Dim myReader As OleDbDataReader = myCMD.ExecuteReader

        myReader.Read()
        Dim col As Integer = myReader.Item(0)
        myReader.Close()

        ' The earlier count decides the branch and also sets how many rows the loop below reads.
        If col > 0 Then
            ComboBox5.Enabled = True
            ComboBox5.Text = ""

            mysql = "SELECT ID,Nome,Cognome FROM Dipendenti ORDER BY Cognome"
            myCMD2 = New OleDbCommand(mysql, objConnection)
            Dim myReader2 As OleDbDataReader = myCMD2.ExecuteReader
            Dim i As Integer = 0
            For i = 0 To col - 1
                myReader2.Read()
                ComboBox5.Items.Add(myReader2.Item(2) & " " & myReader2.Item(1))
                ComboBox6.Items.Add(myReader2.Item(0))

            Next
            myReader2.Close()
        Else
            ComboBox5.Enabled = False
            ComboBox5.Text = "Nessun Dipendente"


            MsgBox("Prima di poter vendere la merce" & vbCr & "bisogna inserire almeno un Dipendente" & vbCr & "e quindi procedere al carico merce.", MsgBoxStyle.Information)
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If


            ' Principale.TextBoxiAnagrafica equal to "0" selects AnagraficaDipendenti; any other
            ' value selects zAnagraficaDipendenti. Either form opens as an MDI child of
            ' Principale.
            If My.Forms.Principale.TextBoxiAnagrafica.Text = "0" Then

                My.Forms.AnagraficaDipendenti.MdiParent = My.Forms.Principale
                My.Forms.AnagraficaDipendenti.Show()

            Else
                My.Forms.zAnagraficaDipendenti.MdiParent = My.Forms.Principale
                My.Forms.zAnagraficaDipendenti.Show()
            End If

            Me.Close()
            ' Leaving here skips the error block, because Err.Number is 0 on this path anyway.
            Exit Sub

        End If

        'fine carica combo
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' Selecting the first name raises SelectedIndexChanged, which moves ComboBox6 to the
        ' matching ID.
        ComboBox5.SelectedIndex = 0

' The normal path also reaches this label. With no error, Err.Number is 0 and the block does
' nothing.
ErrorHandler:

        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim pathath As String = Application.StartupPath & "\Error.log"

            ' Appends one line per error to Error.log in the application's startup folder, with
            ' day/month/year, hour:minute, the error number, Erl, the form name and the
            ' description.
            System.IO.File.AppendAllText(pathath, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & _
                                                   " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & _
                                                   " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        Else
        End If
    End Sub

    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        ' Keeps the hidden ID list on the same index as the visible employee name, so they stay
        ' paired.
        ComboBox6.SelectedIndex = ComboBox5.SelectedIndex

    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    Private Sub DataGridView1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown

        ' A right-click anywhere on DataGridView1 acts on CurrentRow, the highlighted row, not on
        ' the row under the pointer. Nothing happens if the grid has no rows.
        If e.Button = Windows.Forms.MouseButtons.Right And DataGridView1.Rows.Count > 0 Then
            If MsgBox("Eliminare la riga selezionata? " & vbCrLf & "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then


                If objConnection.State = ConnectionState.Closed Then
                    objConnection.Open()
                End If

                Dim mysql As Object

                Dim myCMD2 As OleDbCommand


                Dim myCMD As OleDbCommand

                Dim myDA As OleDbDataAdapter

                Dim myReader2 As OleDbDataReader
                Dim myDA2 As OleDbDataAdapter
                Dim ultimoCodice As Integer

                'assegno a codice l'ultimo valore della tabella 
                mysql = "SELECT MAX(IDCarrello) FROM Carrelli WHERE IDCliente=? AND Concluso=0"
                myCMD2 = New OleDbCommand(mysql, objConnection)
                myCMD2.Parameters.AddWithValue("?", ComboBox2.Items.Item(ComboBox2.SelectedIndex))
                myReader2 = myCMD2.ExecuteReader

                myReader2.Read()
                ultimoCodice = myReader2.Item(0)

                myReader2.Close()
                'fine assegnazione codice
                mysql = "DELETE FROM Carrelli WHERE IDCarrello=? AND IDCliente=? AND ID=?"
                myCMD = New OleDbCommand(mysql, objConnection)
                myCMD.Parameters.AddWithValue("?", ultimoCodice)
                myCMD.Parameters.AddWithValue("?", ComboBox2.Items.Item(ComboBox2.SelectedIndex))
                myCMD.Parameters.AddWithValue("?", DataGridView1.CurrentRow.Cells(0).Value)
                myDA = myCMD.ExecuteScalar

                If objConnection.State = ConnectionState.Closed Then
                    objConnection.Open()
                End If

                Dim Pathient As String = My.Forms.Principale.TextBox6.Text

                TextBox1.Text = TextBox1.Text.Replace("'", "''")
                TextBox13.Text = TextBox13.Text.Replace("'", "''")


                mysql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (?,?,?,?)"
                myCMD2 = New OleDbCommand(mysql, objConnection)
                myCMD2.Parameters.AddWithValue("?", CStr(Now.Date))
                myCMD2.Parameters.AddWithValue("?", Now.Hour & ":" & Now.Minute)
                ' The removal log uses grid columns 2 (description), 1 (product ID) and 3
                ' (quantity) of the current row.
                myCMD2.Parameters.AddWithValue("?", "Rimosso dal carrello " & ultimoCodice & " Cliente " & ComboBox1.Text & " il prodotto : " &
                                                    DataGridView1.Item(2, DataGridView1.CurrentRow.Index).Value.ToString &
                                                    "- ID:" & DataGridView1.Item(1, DataGridView1.CurrentRow.Index).Value &
                                                    " Q.tà " &
                                                    DataGridView1.Item(3, DataGridView1.CurrentRow.Index).Value &
                                                    " Data " & Date.Today.Date & " Dipendente: " &
                                                    ComboBox5.Text)
                myCMD2.Parameters.AddWithValue("?", Pathient)
                myDA2 = myCMD2.ExecuteScalar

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
    ''' Asks for confirmation twice, then deletes every line of the customer's highest-numbered open
    ''' cart. Lines in other carts are kept.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If MsgBox("Eliminare definitivamente l'intero carrello del cliente " & ComboBox1.Text & " ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If MsgBox("Questa operazione non potrà essere annullata. Procedere ugualmente?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                If objConnection.State = ConnectionState.Closed Then
                    objConnection.Open()
                End If

                Dim mysql As Object

                Dim myCMD2 As OleDbCommand


                Dim myCMD As OleDbCommand

                Dim myDA As OleDbDataAdapter

                Dim myReader2 As OleDbDataReader
                Dim ultimoCodice As Integer

                'assegno a codice l'ultimo valore della tabella 
                mysql = "SELECT MAX(IDCarrello) FROM Carrelli WHERE IDCliente=? AND Concluso=0"
                myCMD2 = New OleDbCommand(mysql, objConnection)
                myCMD2.Parameters.AddWithValue("?", ComboBox2.Items.Item(ComboBox2.SelectedIndex))
                myReader2 = myCMD2.ExecuteReader

                myReader2.Read()
                ultimoCodice = myReader2.Item(0)

                myReader2.Close()
                'fine assegnazione codice
                mysql = "DELETE FROM Carrelli WHERE IDCarrello=? AND IDCliente=?"
                myCMD = New OleDbCommand(mysql, objConnection)
                myCMD.Parameters.AddWithValue("?", ultimoCodice)
                myCMD.Parameters.AddWithValue("?", ComboBox2.Items.Item(ComboBox2.SelectedIndex))
                myDA = myCMD.ExecuteScalar

                CaricaCarrello()
            End If
        End If

    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim risp As MsgBoxResult
        ' Reads the row count before the checks. The stock check runs before the empty-cart check,
        ' but with zero rows its loop does nothing and it returns True, so an empty cart still
        ' gets the empty-cart message.
        Dim ultimoindice As Integer = DataGridView1.RowCount
        'controlli preliminari

        If ComboBox2.Text = "" Then
            MsgBox("Questo carrello non è associato a nessun Cliente e quindi non può essere venduto!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        'controllo giacenza in magazzino

        If ControlloGiacenzeCarrello() = False Then

            Exit Sub

        Else
        End If

        If ultimoindice = 0 Then
            MsgBox("Il Carrello è VUOTO e quindi non può essere venduto!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        risp = MsgBox("Il Carrello del Cliente " & ComboBox1.Text & " sarà Completato e Venduto" & vbCrLf & _
                      "(operazione assegnata a " & ComboBox5.Text & ")." & vbCrLf & _
                      "Procedere?", _
                       MsgBoxStyle.YesNo) 'vedo se sono sicuro
        If risp <> MsgBoxResult.Yes Then Exit Sub

        ' CancProdottoSelezionato runs only after the user confirms and before any row is
        ' processed by Vendi.
        CancProdottoSelezionato()

        Vendi()


    End Sub

    ''' <summary>
    ''' Checks every cart row against the stock value in column 8. For each row it adds the row's
    ''' own quantity (column 3) to the quantities of every other row with the same product ID
    ''' (column 1). It returns False at the first row whose total is above its stock, and returns
    ''' True if none is.
    ''' </summary>
    Public Function ControlloGiacenzeCarrello() As Boolean
        ' True is the result unless a row fails; this also covers a grid with no rows.
        ControlloGiacenzeCarrello = True
        Dim ultimoindice As Integer = DataGridView1.RowCount
        Dim iindex As Integer
        Dim myCodice1 As Integer = 0
        Dim myQ1 As Double = 0
        For iindex = 0 To ultimoindice - 1


            myCodice1 = DataGridView1.Item(1, iindex).Value
            myQ1 = DataGridView1.Item(3, iindex).Value

            Dim iindex2 As Integer
            ' Skips the row's own index, so its quantity is counted once, from the assignment
            ' above.
            For iindex2 = 0 To ultimoindice - 1
                If iindex <> iindex2 Then
                    ' are the following values equal?    
                    If myCodice1 = DataGridView1.Item(1, iindex2).Value Then
                        'se sono uguali aggiungo la q.tà della riga alla somma delle q.tà uguali alla q.tà
                        myQ1 += DataGridView1.Item(3, iindex2).Value
                    End If
                End If
            Next
            'fine ricerca

            If myQ1 > DataGridView1.Item(8, iindex).Value Then
                ' If the total still equals the row's own quantity, no other row shares the
                ' product. For example, rows of 2 and 3 for the same product with stock 4 give a
                ' total of 5, which is above 4 and not equal to 2, so the multi-row message is
                ' shown.
                If myQ1 = DataGridView1.Item(3, iindex).Value Then
                    MsgBox("Le giacenze presenti non coprono più le quantità del carrello." & vbCrLf & "Modificare per procedere.", MsgBoxStyle.Exclamation)

                Else
                    MsgBox("Le giacenze presenti non coprono più le quantità del carrello." & vbCrLf & _
                        "Vi sono prodotti presenti in più righe la cui somma supera la giacenza." & vbCrLf & _
                        "Modificare per procedere.", MsgBoxStyle.Exclamation)
                End If
                Return False

            End If
        Next iindex

    End Function

    ''' <summary>
    ''' Rows whose column 1 is "-1" are skipped. Each other row runs movimento, then CALCOLASTATICO
    ''' only when controlloDUE_ZERO is 1, then assegnaVENDITADip, assegnaVENDITACLI and CaricaTesseraFidelity.
    ''' </summary>
    Private Sub Vendi()
        Dim iindex As Integer
        For iindex = 0 To DataGridView1.RowCount - 1
            ' Compares column 1 with the string "-1" through late binding, so lines with that
            ' product ID get none of the per-row updates.
            If DataGridView1.Item(1, iindex).Value <> "-1" Then
                movimento(iindex)
                If controlloDUE_ZERO = 1 Then
                    CALCOLASTATICO(iindex)
                End If

                assegnaVENDITADip(iindex)
                assegnaVENDITACLI(iindex)
                CaricaTesseraFidelity(iindex)
            End If
        Next

        ' These run once after the loop, so every row has been processed while DataGridView1 still
        ' holds the cart, before CompletaCarrello reloads it.
        SalvaListaVendite()
        CompletaCarrello()
        RiempiListaProdotti()
        MsgBox("Carrello Confermato e Venduto.", MsgBoxStyle.OkOnly)
    End Sub
    ''' <summary>
    ''' Marks the customer's cart lines as concluded and reloads the grid.
    ''' </summary>
    Private Sub CompletaCarrello()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()

        End If

        Dim mysql As Object
        Dim myCMD As OleDbCommand

        Dim myDA As OleDbDataAdapter

        ' The filter is only the customer, not a cart ID, so every cart of this customer becomes
        ' concluded. The next ADDCarrello for this customer then finds no open lines and starts a
        ' new cart ID.
        mysql = "UPDATE Carrelli SET Concluso=1 WHERE IDCliente=?"
        myCMD = New OleDbCommand(mysql, objConnection)
        myCMD.Parameters.AddWithValue("?", ComboBox2.Items.Item(ComboBox2.SelectedIndex))
        myDA = myCMD.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        CaricaCarrello()


    End Sub
End Class
