' Edits an existing order (Ordinazione) held in an OleDb database, together with the form's field
' input and reset helpers. Picking a year in ComboBox1 clears the order grids and customer fields,
' and ComboBox5 fills an article's description and price from the Materiale table. Button6, which
' ComboBox4 enables only when Button3 and Button5 are both enabled, calls emettifattura. That
' method finds the order's ID from its number and year, then rewrites the order header, the
' company and customer snapshots and the line items for that ID, and adds a row to the Operazioni
' log. The database methods share objConnection and close it when they finish. Each one catches
' errors with On Error, shows a message and appends the error to Error.log in the startup folder.
Imports System.IO
Imports System.Data.OleDb

Partial Public Class VisualOrdinazione
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Day value that emettifattura writes into the Giorno column of Ordinazioni; it is joined into
    ''' the SQL text rather than bound as a parameter.
    ''' </summary>
    Dim GIORNO As Integer

    ''' <summary>
    ''' The controls are declared WithEvents so that the Handles clauses below can attach their
    ''' event handlers; a new PrintDialog is created on every click of Button1.
    ''' </summary>
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Empties the article entry fields (code, description, price, quantity, VAT and discount)
    ''' without touching the rows already in the grids.
    ''' </summary>
    Private Sub cancellariga()
        TextBox10.Text = "" 'immissione codice
        TextBox11.Text = "" 'immissione descrizione
        TextBox12.Text = "" 'immissione prezzo
        TextBox14.Text = "" 'immissione qta
        ComboBox2.Text = "" 'immissione IVA
        ComboBox3.Text = "" 'immissione sconto
    End Sub
    ''' <summary>
    ''' Scans column 6 of every grid row, which emettifattura reads as the VAT rate. The first row
    ''' whose value is "0" sets ARTIVA to 1, shows ComboBox6 (disabled), TextBox13 and the two
    ''' labels, and stops the scan. If no row matches, each row sets ARTIVA to 0 and hides them
    ''' again, so the last row decides the final state. With an empty grid j is -1, the loop does
    ''' not run and nothing changes.
    ''' </summary>
    Private Sub controlloartiva()
        Dim i As Integer
        Dim j As Integer
        i = 0
        j = DataGridView1.RowCount - 1
        For i = 0 To j 'ciclo sul form che visualizza il SOMMARIO
            If DataGridView1.Rows(i).Cells(6).Value = "0" Then
                ARTIVA = 1
                ComboBox6.Enabled = False
                ComboBox6.Visible = True
                TextBox13.Visible = True
                Label17.Visible = True
                Label18.Visible = True
                Exit Sub
            Else
                ARTIVA = 0
                ComboBox6.Enabled = True
                ComboBox6.Visible = False
                TextBox13.Visible = False
                Label17.Visible = False
                Label18.Visible = False
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Asks for confirmation first, because cancellafattura also clears the customer fields and the
    ''' lines cannot be recovered from the form.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If MsgBox("Cancellare tutte le righe dell'ordinazione?", vbYesNo) = vbYes Then
            cancellafattura()
        End If
    End Sub
    ''' <summary>
    ''' Resets the whole order view: it removes every line from DataGridView1, puts "0,00" back into
    ''' the first four rows of the DataGridView2 VAT summary and into the DataGridView3 totals, and
    ''' clears the customer data.
    ''' </summary>
    Private Sub cancellafattura() 'cancella tutti gli oggetti passati per iva
        ' The Err_display label is also reached when the method ends normally, so the handler only
        ' logs when Err.Number is not 0.
        On Error GoTo Err_display
        DataGridView1.Rows.Clear() 'tabella con il sommario dell'ordinazione (iva,totali,scontrino)
        Dim k As Integer
        k = 0
        ' Relies on DataGridView2 having at least four rows (k = 0 to 3); a missing row raises an
        ' error that the handler reports, and the resets after it are then skipped.
        Do
            DataGridView2.Rows(k).Cells(0).Value = "0,00" 'imponibile
            DataGridView2.Rows(k).Cells(2).Value = "0,00" 'iva
            DataGridView2.Rows(k).Cells(3).Value = "0,00" 'totale
            k += 1
        Loop Until k > 3
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        TextBox23.Text = ""
        cancelladaticliente()
' Writes a log line that starts with day/month/year and hour:minute built from Date.Now, then the
' error number, Erl, form name and description, each entry on its own line.
Err_display:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    Private Sub cancelladaticliente()
        ComboBox8.Text = "" 'cognome/rag sociale
        TextBox8.Text = "" 'indirizzo
        TextBox3.Text = "" 'civico
        TextBox4.Text = "" 'cap
        TextBox5.Text = "" 'città
        TextBox7.Text = "" 'piva
        TextBox9.Text = "" 'CF
    End Sub
    ''' <summary>
    ''' Setting Handled discards every keystroke, so a payment method can only be chosen from the
    ''' list.
    ''' </summary>
    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        e.Handled = True 'impedisce la digitazione nella casella
    End Sub
    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' Button6, which saves the changes, is enabled only when both Button3 and Button5 are
        ' enabled at the moment the payment method changes.
        If Button3.Enabled And Button5.Enabled Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        PrintDialog1 = New PrintDialog
        PrintDialog1.ShowDialog()
    End Sub
    ''' <summary>
    ''' Looks up the chosen internal code in Materiale and copies column 1 into the description box
    ''' and column 5 into the price box.
    ''' </summary>
    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo Err_display
        ' Opens the connection only when it is closed, so the method still works if another caller
        ' left it open.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim objcommand As OleDbCommand
        Dim objreader As OleDbDataReader
        Dim strsql As String
        Dim varControllo As String 'variabile per verifica esistenza articolo
        varControllo = ComboBox5.Text
        ' Doubles every single quote so that a code such as O'K stays inside the SQL string
        ' literal; the value is joined into the text, not bound as a parameter.
        varControllo = varControllo.Replace("'", "''")
        strsql = "SELECT * FROM Materiale WHERE CodInterno='" & varControllo & "'"
        objcommand = New OleDbCommand(strsql, objConnection)
        objreader = objcommand.ExecuteReader()
        ' The result of Read is not checked: if no row matches, reading objreader(1) raises an
        ' error and control jumps to Err_display, which closes the reader and connection before
        ' logging.
        objreader.Read()
        TextBox11.Text = objreader(1).ToString
        TextBox12.Text = objreader(5).ToString
        objreader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Err_display:
        If Err.Number <> 0 Then
            If objreader IsNot Nothing Then objreader.Close()
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub
    ''' <summary>
    ''' The confirmation appears after emettifattura returns, including after its handler has
    ''' already shown and logged an error.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        emettifattura()
        MsgBox("Ordinazione modificata")
    End Sub
    ''' <summary>
    ''' Saves the edited order. It rewrites the Ordinazioni row, replaces the company and customer
    ''' snapshots linked to the order, deletes and reinserts all line items from DataGridView1, and
    ''' logs the operation. Every step after the ID lookup uses NUMEROR, so that lookup must succeed
    ''' first.
    ''' </summary>
    Private Sub emettifattura()
        On Error GoTo Err_display
        Dim connection As New OleDbCommand
        ' Opens without checking the state, so the connection is expected to be closed when this
        ' runs; the other database methods close it when they finish.
        objConnection.Open()
        connection.Connection = objConnection
        Dim sqlcmd As OleDbCommand
        Dim sqlda As OleDbDataAdapter 'dichiaro il dataadapter che utilizzo con le query di aggiornamento
        Dim strsql As String
        Dim DataInser As Date 'data da utilizzare come data fattura
        Dim DataGiorno As Integer 'giorno da utilizzare come giorno fattura
        Dim DataMese As Integer
        Dim DataAnno As Integer
        Dim objcommandID As OleDbCommand
        Dim objreaderID As OleDbDataReader 'oggetto che lo userò per leggere il risultato 
        DataInser = Date.Now.Date 'memorizza la data odierna
        DataGiorno = DataInser.Day 'estrapola il giorno
        DataMese = DataInser.Month 'estrapola il mese
        DataAnno = DataInser.Year 'estrapola l'anno
        '-----query che recupera l'ID dell'ordinazione-----
        strsql = "SELECT ID FROM Ordinazioni WHERE Numero=? AND Anno=?"
        objcommandID = New OleDbCommand(strsql, objConnection)
        objcommandID.Parameters.AddWithValue("Numero", ComboBox7.Text)
        objcommandID.Parameters.AddWithValue("Anno", ComboBox1.Text)
        objreaderID = objcommandID.ExecuteReader
        ' If no order matches the number and year, objreaderID(0) raises an error and no update is
        ' made.
        objreaderID.Read()
        Dim NUMEROR As Integer 'declaring a local variable
        NUMEROR = objreaderID(0)
        objreaderID.Close()
        ' GIORNO and NUMEROR are joined into the text, while the other seven values are bound in
        ' placeholder order: number, month from ComboBox9, year, payment, then the three amount
        ' boxes.
        strsql = "UPDATE Ordinazioni SET (Numero=?,Giorno=" & GIORNO & ",Mese=?,Anno=?,Pagamento=?,ST=?,SIN=?,SIM=?) WHERE ID=" & NUMEROR & ""

        sqlcmd = New OleDbCommand(strsql, objConnection)
        sqlcmd.Parameters.AddWithValue("Numero", ComboBox7.Text)
        sqlcmd.Parameters.AddWithValue("Mese", ComboBox9.Text)
        sqlcmd.Parameters.AddWithValue("Anno", ComboBox1.Text)
        sqlcmd.Parameters.AddWithValue("Pagamento", ComboBox4.Text)
        sqlcmd.Parameters.AddWithValue("ST", TextBox15.Text)
        sqlcmd.Parameters.AddWithValue("SIN", TextBox16.Text)
        sqlcmd.Parameters.AddWithValue("SIM", TextBox17.Text)
        sqlda = sqlcmd.ExecuteScalar()
        '-----query che modifica i dati dell'intestazione azienda------
        strsql = "SELECT * FROM DatiOrdinazione"
        Dim sqlcommandAZIENDA As New OleDbCommand(strsql, objConnection)
        Dim sqlreaderAZIENDA As OleDbDataReader = sqlcommandAZIENDA.ExecuteReader
        sqlreaderAZIENDA.Read()
        Dim NomeAZIENDA As String = sqlreaderAZIENDA(1).ToString
        Dim ViaAZIENDA As String = sqlreaderAZIENDA(2).ToString
        Dim NumeroAZIENDA As String = sqlreaderAZIENDA(3).ToString
        Dim CapAZIENDA As String = sqlreaderAZIENDA(4).ToString
        Dim CittaAZIENDA As String = sqlreaderAZIENDA(5).ToString
        Dim StatoAZIENDA As String = sqlreaderAZIENDA(6).ToString
        Dim PIVAAZIENDA As String = sqlreaderAZIENDA(7).ToString
        Dim CFAZIENDA As String = sqlreaderAZIENDA(8).ToString
        Dim ProvAZIENDA As String = sqlreaderAZIENDA(9).ToString
        Dim LogoAZIENDA As String = sqlreaderAZIENDA(10).ToString
        sqlreaderAZIENDA.Close()
        strsql = "UPDATE IntestazioneOrdinazione SET (Nome=?,Via=?,N=?,CAP=?,Citta=?,Stato=?,Piva=?,CF=?,Reg=?,Logo=?) WHERE Fattura=" & NUMEROR & ""
        Dim sqlcmdAZIENDA As New OleDbCommand(strsql, objConnection)
        sqlcmdAZIENDA.Parameters.AddWithValue("Nome", NomeAZIENDA)
        sqlcmdAZIENDA.Parameters.AddWithValue("Via", ViaAZIENDA)
        sqlcmdAZIENDA.Parameters.AddWithValue("N", NumeroAZIENDA)
        sqlcmdAZIENDA.Parameters.AddWithValue("CAP", CapAZIENDA)
        sqlcmdAZIENDA.Parameters.AddWithValue("Citta", CittaAZIENDA)
        sqlcmdAZIENDA.Parameters.AddWithValue("Stato", StatoAZIENDA)
        sqlcmdAZIENDA.Parameters.AddWithValue("Piva", PIVAAZIENDA)
        sqlcmdAZIENDA.Parameters.AddWithValue("CF", CFAZIENDA)
        sqlcmdAZIENDA.Parameters.AddWithValue("Reg", ProvAZIENDA)
        sqlcmdAZIENDA.Parameters.AddWithValue("Logo", LogoAZIENDA)
        Dim sqldaAZIENDA As OleDbDataAdapter = sqlcmdAZIENDA.ExecuteScalar()
        '-----query che aggiorna i dati del cliente nella tabella ClienteOrdinazione------
        strsql = "SELECT count(*) FROM Fornitori WHERE ID=" & CLIENTE(ComboBox11.SelectedIndex) & ""
        Dim sqlcommandCliente2 As New OleDbCommand(strsql, objConnection)
        Dim sqlreaderCliente2 As OleDbDataReader = sqlcommandCliente2.ExecuteReader
        sqlreaderCliente2.Read()
        If sqlreaderCliente2(0) = 1 Then
            strsql = "SELECT * FROM Fornitori WHERE ID=" & CLIENTE(ComboBox11.SelectedIndex) & ""
            Dim sqlcommandCliente As New OleDbCommand(strsql, objConnection)
            Dim sqlreaderCliente As OleDbDataReader = sqlcommandCliente.ExecuteReader
            sqlreaderCliente.Read()
            Dim Nome As String = sqlreaderCliente(1).ToString
            Dim via As String = sqlreaderCliente(2).ToString
            Dim N As String = sqlreaderCliente(3).ToString
            Dim CAP As String = sqlreaderCliente(4).ToString
            Dim Citta As String = sqlreaderCliente(5).ToString
            Dim Piva As String = sqlreaderCliente(6).ToString
            Dim CF As String = sqlreaderCliente(7).ToString
            ' Province and country come from columns 31 and 11 of the Fornitori row, which are not
            ' next to the columns 1 to 7 read above.
            Dim Prov As Object = sqlreaderCliente(31).ToString
            Dim Stato As String = sqlreaderCliente(11).ToString
            sqlreaderCliente.Close()
            Dim intestazione 'variabile contenente il tipo di fattura (R,CN ecc ecc.)
            intestazione = ""
            ' The header type is "R" when RadioButton1 is checked and "CN" in every other case.
            If RadioButton1.Checked = True Then
                intestazione = "R"
            Else
                intestazione = "CN"
            End If
            strsql = "UPDATE ClienteOrdinazione SET (Nome=?,Via=?,N=?,CAP=?,Città=?,Piva=?,CF=?,Stato=?,Prov=?,Intestazione=?)  WHERE Fattura=" & NUMEROR & ""
            Dim sqlcmdCliente As New OleDbCommand(strsql, objConnection)
            sqlcmdCliente.Parameters.AddWithValue("Nome", Nome)
            sqlcmdCliente.Parameters.AddWithValue("Via", via)
            sqlcmdCliente.Parameters.AddWithValue("N", N)
            sqlcmdCliente.Parameters.AddWithValue("CAP", CAP)
            sqlcmdCliente.Parameters.AddWithValue("Citta", Citta)
            sqlcmdCliente.Parameters.AddWithValue("Piva", Piva)
            sqlcmdCliente.Parameters.AddWithValue("CF", CF)
            sqlcmdCliente.Parameters.AddWithValue("Stato", Stato)
            sqlcmdCliente.Parameters.AddWithValue("Prov", Prov)
            sqlcmdCliente.Parameters.AddWithValue("Intestazione", intestazione)
            Dim sqldaCliente As OleDbDataAdapter = sqlcmdCliente.ExecuteScalar()
        Else
            ' Warns that the record is gone, then saves the customer snapshot from the form
            ' fields, using the same placeholder order as the branch above.
            MsgBox("I Dati del Cliente sono stati rimossi dal DataBase!" & vbCr & "L'ordinazione sarà emessa con i dati visualizzati.", MsgBoxStyle.Exclamation)
            Dim intestazione
            intestazione = ""
            If RadioButton1.Checked = True Then
                intestazione = "R"
            Else
                intestazione = "CN"
            End If
            strsql = "UPDATE ClienteOrdinazione SET (Nome=?,Via=?,N=?,CAP=?,Città=?,Piva=?,CF=?,Stato=?,Prov=?,Intestazione=?) WHERE Fattura=" & NUMEROR & ""
            Dim sqlcmdCliente As New OleDbCommand(strsql, objConnection)
            sqlcmdCliente.Parameters.AddWithValue("Nome", ComboBox8.Text)
            sqlcmdCliente.Parameters.AddWithValue("Via", TextBox8.Text)
            sqlcmdCliente.Parameters.AddWithValue("N", TextBox3.Text)
            sqlcmdCliente.Parameters.AddWithValue("CAP", TextBox4.Text)
            sqlcmdCliente.Parameters.AddWithValue("Citta", TextBox5.Text)
            sqlcmdCliente.Parameters.AddWithValue("Piva", TextBox7.Text)
            sqlcmdCliente.Parameters.AddWithValue("CF", TextBox9.Text)
            sqlcmdCliente.Parameters.AddWithValue("Stato", TextBox18.Text)
            sqlcmdCliente.Parameters.AddWithValue("Prov", TextBox22.Text)
            sqlcmdCliente.Parameters.AddWithValue("Intestazione", intestazione)
            Dim sqldaCliente As OleDbDataAdapter = sqlcmdCliente.ExecuteScalar()
        End If
        '-------query che elimina tutte le righe aventi il valore della fattura---------
        strsql = "DELETE FROM ContenutoOrdinazione WHERE Fattura=" & NUMEROR & ""
        Dim sqlcmd2 As New OleDbCommand(strsql, objConnection)
        Dim sqlda2 As OleDbDataAdapter = sqlcmd2.ExecuteScalar()
        '-------LOOP LETTURE RIGHE ORDINAZIONE-----
        Dim z As Integer
        Dim k As Integer
        Dim valIVA As String
        Dim valQTA As String
        Dim valPREZZO As String
        Dim valDESC As String
        Dim valCODICE As String
        Dim valSCONTO As String
        Dim valIVAperc As String
        Dim aliquotaIVA As Double

        ' RowCount - 1 is the last row index; with an empty grid k is -1, the loop does not run
        ' and the order is saved with no lines.
        k = DataGridView1.RowCount - 1

        For z = 0 To k 'ciclo in funzione del numero di righe presenti nella griglia
            'riempie il vettore degli elementi della griglia
            valDESC = DataGridView1.Rows(z).Cells(3).Value
            valCODICE = DataGridView1.Rows(z).Cells(0).Value
            valQTA = DataGridView1.Rows(z).Cells(1).Value
            valPREZZO = DataGridView1.Rows(z).Cells(2).Value
            valSCONTO = DataGridView1.Rows(z).Cells(4).Value
            valIVAperc = DataGridView1.Rows(z).Cells(6).Value
            valIVA = DataGridView1.Rows(z).Cells(7).Value 'Totale
            ' Turns the VAT column text into a fraction, for example "10" becomes 0.1 and "Esente"
            ' becomes 0. Any other text leaves aliquotaIVA at the value from the previous row, or
            ' at 0 on the first row.
            If valIVAperc = "4" Then
                aliquotaIVA = 0.04
            End If
            If valIVAperc = "10" Then
                aliquotaIVA = 0.1
            End If
            If valIVAperc = "20" Then
                aliquotaIVA = 0.2
            End If
            If valIVAperc = "Esente" Then
                aliquotaIVA = 0
            End If

            '-------query che INSERISCE i codici nella tabella ContenutoOrdinazione della MATERIALI----------
            strsql = "INSERT INTO ContenutoOrdinazione (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto) VALUES (?,?,?,?,?,?,?)"
            Dim sqlcmdContenuto As New OleDbCommand(strsql, objConnection)
            sqlcmdContenuto.Parameters.AddWithValue("Fattura", NUMEROR)
            sqlcmdContenuto.Parameters.AddWithValue("Descrizione", valDESC)
            sqlcmdContenuto.Parameters.AddWithValue("Un", valCODICE)
            sqlcmdContenuto.Parameters.AddWithValue("Quantita", valQTA)
            sqlcmdContenuto.Parameters.AddWithValue("PrezzoUni", valSCONTO)
            sqlcmdContenuto.Parameters.AddWithValue("AliquotaIVA", aliquotaIVA)
            sqlcmdContenuto.Parameters.AddWithValue("Sconto", valIVA)
            Dim sqldaContenuto As OleDbDataAdapter = sqlcmdContenuto.ExecuteScalar()
        Next z
        '------inserimento riga log------
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Memo As String 'utilizzata a scopo del log operazioni
        Memo = Principale.TextBox6.Text
        strsql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "',?,?);"
        Dim objcommand2 As OleDbCommand
        Dim objdadapter2 As OleDbDataAdapter
        objcommand2 = New OleDbCommand(strsql, objConnection)
        objcommand2.Parameters.AddWithValue("Testo", "Modificata l'ordinazione N°" & ComboBox7.Text & " del " & ComboBox1.Text)
        objcommand2.Parameters.AddWithValue("Utente", Memo)
        objdadapter2 = objcommand2.ExecuteScalar()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        '-----chiudo le connessioni----
        sqlreaderCliente2.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' On error the handler only closes the connection; changes already made before the failing step
' stay in the database.
Err_display:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub
    ''' <summary>
    ''' Accepts digits, backspace (code 8) and the comma (code 44); a period is rejected, so
    ''' decimals must be typed with a comma, as in the "0,00" default.
    ''' </summary>
    Private Sub TextBox15_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Clears the "0,00" placeholder on click so that the user types a new amount instead of
    ''' appending to it; any other value is kept.
    ''' </summary>
    Private Sub TextBox15_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        If TextBox15.Text = "0,00" Then
            TextBox15.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Same filter as TextBox15: only digits, backspace and the comma are accepted.
    ''' </summary>
    Private Sub TextBox16_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same as TextBox15: removes the "0,00" default on click and leaves other values in place.
    ''' </summary>
    Private Sub TextBox16_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        If TextBox16.Text = "0,00" Then
            TextBox16.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Same filter as TextBox15: only digits, backspace and the comma are accepted.
    ''' </summary>
    Private Sub TextBox17_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same as TextBox15: removes the "0,00" default on click and leaves other values in place.
    ''' </summary>
    Private Sub TextBox17_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        If TextBox17.Text = "0,00" Then
            TextBox17.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Choosing a real year, anything other than the "Selezionare" prompt, enables month selection,
    ''' fills the months, and disables and empties the order-number box. It then clears the grids
    ''' and customer data, so an order loaded for another year cannot stay on screen.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        If ComboBox1.Text <> "Selezionare" Then
            ComboBox9.Enabled = True
            riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            cancellafattura()
        End If
    End Sub


End Class
