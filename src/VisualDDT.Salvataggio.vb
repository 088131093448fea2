' Saves the edits made on this form to a delivery note (DDT) that is already in the database, and
' manages the form's grids and input fields. Button6 calls emettifattura, which finds the note's
' ID by number and year and updates its header row. It then copies the company data from DatiDDT
' into IntestazioneDDT and refreshes the customer copy in ClienteDDT, taken from Fornitori or from
' the on-screen fields. Finally it replaces all content rows inside a transaction and logs the
' change in Operazioni. The routines share objConnection: each one opens it and closes it on exit
' or in its error handler, and errors are shown and appended to Error.log.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class VisualDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The integer is written straight into the UPDATE DDT text as the Giorno value rather than
    ''' passed as a parameter.
    ''' </summary>
    Dim GIORNO As Integer
    ' Set by emettifattura: True only when the note was saved.
    Private DDTSalvato As Boolean

    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    ''' <summary>
    ''' The text of ComboBox9 becomes the Mese parameter of the DDT update, while the SelectedIndex
    ''' of ComboBox8 picks the customer ID from CLIENTE.
    ''' </summary>
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' TextBox15, TextBox16 and TextBox17 feed the ST, SIN and SIM columns and accept only digits,
    ''' backspace and the comma.
    ''' </summary>
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Scans the grid rows in order, and the first row whose rate cell (column 6) is "0" sets
    ''' ARTIVA to 1 and stops the scan. Every earlier row sets it back to 0. Example: rates
    ''' "10","0","4" exit at the second row with ARTIVA=1; rates "10","4" end with 0. An empty grid
    ''' runs no iteration and leaves everything unchanged.
    ''' </summary>
    Private Sub controlloartiva()
        For riga = 0 To DataGridView1.RowCount - 1
            If DataGridView1.Rows(riga).Cells(6).Value = "0" Then
                ARTIVA = 1
                ' With a zero-rate line, ComboBox6 is shown but locked, and TextBox13 with its two
                ' labels appear.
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
        Next
    End Sub
    Private Sub Button8_Click(sender As System.Object, e As System.EventArgs) Handles Button8.Click
        ' Nothing is cleared unless the user answers Yes.
        If MsgBox("Cancellare tutte le righe del DDT?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            cancellafattura()
        End If
    End Sub

    ''' <summary>
    ''' Resets the note on screen. It empties the line grid and writes "0,00", in the comma-decimal
    ''' format the text boxes use, into the total cells, then clears the customer fields.
    ''' </summary>
    Private Sub cancellafattura()
        On Error GoTo generr

        DataGridView1.Rows.Clear()
        ' Assumes DataGridView2 has at least four rows; with fewer, the index raises an error that
        ' goes to generr.
        For i = 0 To 3
            DataGridView2.Rows(i).Cells(0).Value = "0,00"
            DataGridView2.Rows(i).Cells(2).Value = "0,00"
            DataGridView2.Rows(i).Cells(3).Value = "0,00"
        Next
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        TextBox23.Text = ""
        cancelladaticliente()
11:     Exit Sub
13:     'routine gestione errori generalizzata
generr:
        'incolonna su un'unica stringa gli elementi della stringa array che contengono informazioni sull'errore
        Dim messaggio As String


        ' The dialog shows only the error number, and the full detail goes to the log file.
        messaggio = "Unexpected error" &
            Err.Number().ToString() &
            " in Form " &
            Me.Name.ToString() &
            vbNewLine &
            "Contattare il Fornitore del Software per segnalare l'errore."

        MsgBox(messaggio, MsgBoxStyle.OkOnly)


        'Apre un file di testo col nome Application.StartupPath & "\Error.log" 
        'per accodare il messaggio regolarmente completo che verrà mostrato in seguito
        Dim fp As String 'sarà il percorso completo del file di testo
        fp = Application.StartupPath & "\Error.log"
        ' Date and time parts are joined without zero padding, so 9 hours and 5 minutes are
        ' written as "9:5".
        messaggio = DateTime.Now.Day.ToString() & "/" &
            DateTime.Now.Month.ToString() & "/" &
            DateTime.Now.Year.ToString() &
            " Ora:" &
            DateTime.Now.Hour &
            ":" &
            DateTime.Now.Minute &
            " - Error Number: " & Err.Number &
            " Line:" & Err.Erl &
            " in Form " & Me.Name.ToString() &
            " - Descrizione Tecnica: " & Err.Description & vbNewLine
        ' AppendAllText creates Error.log if it does not exist and otherwise adds the line at the
        ' end.
        System.IO.File.AppendAllText(fp, messaggio)

    End Sub
    ''' <summary>
    ''' Clears the same customer fields that emettifattura falls back on when the customer is no
    ''' longer in Fornitori.
    ''' </summary>
    Private Sub cancelladaticliente()
        ComboBox8.Text = ""
        TextBox8.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox7.Text = ""
        TextBox9.Text = ""
    End Sub

    Private Sub ComboBox4_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        ' Marking every key as handled stops typing, so ComboBox4 changes only through list
        ' selection.
        e.Handled = True
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' The save button is enabled only when both Button3 and Button5 are already enabled.
        If Button3.Enabled = True And Button5.Enabled = True Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        ' A new dialog is created on every click, and the user's choice is not read afterwards.
        PrintDialog1 = New PrintDialog
        PrintDialog1.ShowDialog()

    End Sub
    Private Sub ComboBox5_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo generr

        ' Opens the shared connection only if it is closed, so the handler also works when the
        ' connection is already open.
        If (objConnection.State = ConnectionState.Closed) Then
            objConnection.Open()
        End If

        Dim objCMD As OleDbCommand
        Dim objDataReader As OleDbDataReader
        Dim strSQL As String
        Dim ARGOMENTO As String
        ARGOMENTO = ComboBox5.Text
        ' Looks up the material by internal code and copies columns 1 and 5 of the matching row
        ' into TextBox11 and TextBox12. When no row matches, Read returns False, the column access
        ' raises an error, and generr handles it.
        strSQL = "SELECT * FROM Materiale WHERE CodInterno=?"
        objCMD = New OleDbCommand(strSQL, objConnection)
        objCMD.Parameters.AddWithValue("@CodInterno", ARGOMENTO)
        objDataReader = objCMD.ExecuteReader

        objDataReader.Read()
        Me.TextBox11.Text = objDataReader(1).ToString()
        Me.TextBox12.Text = objDataReader(5).ToString()

        objDataReader.Close()
        ' The connection is closed again because emettifattura opens it without checking its
        ' state.
        If (objConnection.State = ConnectionState.Open) Then
            objConnection.Close()
        End If
        Exit Sub
13:     'routine gestione errori generalizzata
generr:
        'incolonna su un'unica stringa gli elementi della stringa array che contengono informazioni sull'errore
        Dim messaggio As String


        messaggio = "Unexpected error" &
            Err.Number().ToString() &
            " in Form " &
            Me.Name.ToString() &
            vbNewLine &
            "Contattare il Fornitore del Software per segnalare l'errore."

        MsgBox(messaggio, MsgBoxStyle.OkOnly)


        'Apre un file di testo col nome Application.StartupPath & "\Error.log" 
        'per accodare il messaggio regolarmente completo che verrà mostrato in seguito
        Dim fp As String 'sarà il percorso completo del file di testo
        fp = Application.StartupPath & "\Error.log"
        messaggio = DateTime.Now.Day.ToString() & "/" &
            DateTime.Now.Month.ToString() & "/" &
            DateTime.Now.Year.ToString() &
            " Ora:" &
            DateTime.Now.Hour &
            ":" &
            DateTime.Now.Minute &
            " - Error Number: " & Err.Number &
            " Line:" & Err.Erl &
            " in Form " & Me.Name.ToString() &
            " - Descrizione Tecnica: " & Err.Description & vbNewLine
        System.IO.File.AppendAllText(fp, messaggio)

    End Sub

    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles Button6.Click
        ' emettifattura handles its own errors and does not rethrow, so the message depends on
        ' DDTSalvato.
        emettifattura()
        If DDTSalvato Then MsgBox("DDT modificato")
    End Sub
    ''' <summary>
    ''' Writes every part of the on-screen note back to its rows and sets DDTSalvato to True once
    ''' the content rows are committed.
    ''' </summary>
    Private Sub emettifattura()
        On Error GoTo generr
        ' Reset first, so any failure that jumps to generr before the commit leaves the flag
        ' False.
        DDTSalvato = False
        Dim cmd3 As New OleDbCommand
        Dim IDfattura As Integer
        Dim CNA As String
        Dim VIA As String
        Dim NC As String
        Dim CAPC As String
        Dim CITTAC As String
        Dim PIVAC As String
        Dim CFC As String
        Dim sburdata As Date = Now.Date
        Dim gT As Integer
        Dim Mt As Integer
        Dim aT As Integer
        Dim iVa As Double
        Dim transazione As OleDbTransaction = Nothing

        ' Open is called without a state check, so the connection must be closed on entry, which
        ' every error path and normal exit here ensures.
        objConnection.Open()
        cmd3.Connection = objConnection
        gT = sburdata.Day
        Mt = sburdata.Month
        aT = sburdata.Year

        Dim strSQL As String

        ' Number and year identify the note. When no row matches, reading dR(0) raises an error
        ' and nothing is updated.
        strSQL = "SELECT ID FROM DDT WHERE Numero=? AND Anno=?"
        Dim iDF As New OleDbCommand(strSQL, objConnection)
        iDF.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        iDF.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim dR As OleDbDataReader
        dR = iDF.ExecuteReader
        dR.Read()
        IDfattura = dR(0)
        dR.Close()
        ' The ? marks are filled positionally in the order the parameters are added: Numero, Mese,
        ' Anno, Pagamento, ST, SIN, SIM. The day and the ID are concatenated into the text.
        strSQL = "UPDATE DDT SET (Numero=?,Giorno=" & GIORNO & ",Mese=?,Anno=?,Pagamento=?,ST=?,SIN=?,SIM=?) WHERE ID=" & IDfattura & ""
        Dim dE As New OleDbCommand(strSQL, objConnection)
        dE.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        dE.Parameters.AddWithValue("@Mese", ComboBox9.Text)
        dE.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        dE.Parameters.AddWithValue("@Pagamento", ComboBox4.Text)
        dE.Parameters.AddWithValue("@ST", TextBox15.Text)
        dE.Parameters.AddWithValue("@SIN", TextBox16.Text)
        dE.Parameters.AddWithValue("@SIM", TextBox17.Text)
        Dim okP As OleDbDataAdapter
        okP = dE.ExecuteScalar

        'modifica'intestazione fattura
        strSQL = "SELECT * FROM DatiDDT"
        Dim fE As New OleDbCommand(strSQL, objConnection)
        Dim dS As OleDbDataReader
        dS = fE.ExecuteReader
        ' Only the first row of DatiDDT is read, and it supplies the company name, address,
        ' country (column 6), VAT and tax codes, Reg (column 9) and Logo (column 10).
        dS.Read()
        CNA = dS(1).ToString()
        VIA = dS(2).ToString()
        NC = dS(3).ToString()
        CAPC = dS(4).ToString()
        CITTAC = dS(5).ToString()
        PIVAC = dS(7).ToString()
        CFC = dS(8).ToString()
        Dim pRV As String = dS(10).ToString()
        Dim rEG As String = dS(9).ToString()
        Dim sTT As String = dS(6).ToString()
        dS.Close()
        ' Stato is added right after Citta so that its position matches the sixth ? in the SET
        ' list.
        strSQL = "UPDATE IntestazioneDDT SET (Nome=?,Via=?,N=?,CAP=?,Citta=?,Stato=?,Piva=?,CF=?,Reg=?,Logo=?) WHERE Fattura=" & IDfattura & ""
        Dim fEA As New OleDbCommand(strSQL, objConnection)
        fEA.Parameters.AddWithValue("@Nome", CNA)
        fEA.Parameters.AddWithValue("@Via", VIA)
        fEA.Parameters.AddWithValue("@N", NC)
        fEA.Parameters.AddWithValue("@CAP", CAPC)
        fEA.Parameters.AddWithValue("@Citta", CITTAC)
        fEA.Parameters.AddWithValue("@Stato", sTT)
        fEA.Parameters.AddWithValue("@Piva", PIVAC)
        fEA.Parameters.AddWithValue("@CF", CFC)
        fEA.Parameters.AddWithValue("@Reg", rEG)
        fEA.Parameters.AddWithValue("@Logo", pRV)
        Dim dSA As OleDbDataAdapter
        dSA = fEA.ExecuteScalar    'esegue inetstazione fattura
        'modifica cliente fatturazione
        strSQL = "SELECT count(*) FROM Fornitori WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""
        Dim fEB As New OleDbCommand(strSQL, objConnection)
        Dim dSB As OleDbDataReader
        dSB = fEB.ExecuteReader
        dSB.Read()
        ' Any count other than exactly 1 takes the else branch and saves the on-screen data.
        If dSB(0) = 1 Then 'se il cliente esiste nel DB
            strSQL = "SELECT * FROM Fornitori WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""
            Dim fEI As New OleDbCommand(strSQL, objConnection)
            Dim dSI As OleDbDataReader
            dSI = fEI.ExecuteReader
            dSI.Read()
            ' Fornitori columns: 3 name, 8 street, 9 house number, 10 postal code, 7 city, 17 VAT
            ' number, 4 tax code, 31 province, 11 country.
            CNA = dSI(3).ToString()
            VIA = dSI(8).ToString()
            NC = dSI(9).ToString()
            CAPC = dSI(10).ToString()
            CITTAC = dSI(7).ToString()
            PIVAC = dSI(17).ToString()
            CFC = dSI(4).ToString()
            Dim pROV = dSI(31).ToString
            Dim sTAt As String = dSI(11).ToString()
            dSI.Close()
            Dim INT
            INT = ""
            ' The header type is "R" when RadioButton1 is checked and "CN" in every other case.
            If RadioButton1.Checked Then
                INT = "R"
            Else
                INT = "CN"
            End If
            strSQL = "UPDATE ClienteDDT SET (Nome=?,Via=?,N=?,CAP=?,Città=?,Piva=?,CF=?,Stato=?,Prov=?,Intestazione=?)  WHERE Fattura=" & IDfattura & ""
            Dim fEC As New OleDbCommand(strSQL, objConnection)
            fEC.Parameters.AddWithValue("@Nome", CNA)
            fEC.Parameters.AddWithValue("@Via", VIA)
            fEC.Parameters.AddWithValue("@N", NC)
            fEC.Parameters.AddWithValue("@CAP", CAPC)
            fEC.Parameters.AddWithValue("@Citta", CITTAC)
            fEC.Parameters.AddWithValue("@Piva", PIVAC)
            fEC.Parameters.AddWithValue("@CF", CFC)
            fEC.Parameters.AddWithValue("@Stato", sTAt)
            fEC.Parameters.AddWithValue("@Prov", pROV)
            fEC.Parameters.AddWithValue("@Intestazione", INT)
            Dim dSC As OleDbDataAdapter
            dSC = fEC.ExecuteScalar

        Else 'se il cliente è stato eliminato dal DB
            ' The customer record is gone, so the values come from the form fields, including
            ' TextBox18 for the country and TextBox22 for the province.
            MsgBox("I Dati del Cliente sono stati rimossi dal DataBase!" & vbCr & "La fattura sarà emessa con i dati visualizzati.", MsgBoxStyle.Exclamation)
            Dim INT
            INT = ""
            If RadioButton1.Checked Then
                INT = "R"
            Else
                INT = "CN"
            End If
            strSQL = "UPDATE ClienteDDT SET (Nome=?,Via=?,N=?,CAP=?,Città=?,Piva=?,CF=?,Stato=?,Prov=?,Intestazione=?) WHERE Fattura=" & IDfattura & ""
            Dim fED As New OleDbCommand(strSQL, objConnection)
            fED.Parameters.AddWithValue("@Nome", ComboBox8.Text)
            fED.Parameters.AddWithValue("@Via", TextBox8.Text)
            fED.Parameters.AddWithValue("@N", TextBox3.Text)
            fED.Parameters.AddWithValue("@CAP", TextBox4.Text)
            fED.Parameters.AddWithValue("@Citta", TextBox5.Text)
            fED.Parameters.AddWithValue("@Piva", TextBox7.Text)
            fED.Parameters.AddWithValue("@CF", TextBox9.Text)
            fED.Parameters.AddWithValue("@Stato", TextBox18.Text)
            fED.Parameters.AddWithValue("@Prov", TextBox22.Text)
            fED.Parameters.AddWithValue("@Intestazione", INT)
            Dim dSD As OleDbDataAdapter
            dSD = fED.ExecuteScalar
        End If
        ' Every saved line is deleted and the grid is written back row by row. A transaction
        ' wraps this, so an error after the delete rolls back and keeps the saved lines.
        transazione = objConnection.BeginTransaction()
        strSQL = "DELETE FROM ContenutoDDT WHERE Fattura=" & IDfattura & ""
        Dim cmD4 As New OleDbCommand(strSQL, objConnection)
        ' A command run on a connection with a pending transaction must be enlisted in it, which
        ' is why both the delete and every insert set Transaction.
        cmD4.Transaction = transazione
        Dim daD4 As OleDbDataAdapter
        daD4 = cmD4.ExecuteScalar

        ' With an empty grid the loop is skipped, and the commit leaves the note with no content
        ' rows.
        For riga = 0 To DataGridView1.RowCount - 1
            Dim descrizione As String
            Dim quantità As String
            Dim unitario As String
            Dim unita As String
            Dim sconto As String
            Dim aliquota As String
            Dim idarticolo As String
            ' Grid columns: 0 unit price, 1 quantity, 2 unit, 3 description, 4 discount, 6 rate
            ' code, 7 article ID.
            descrizione = DataGridView1.Rows(riga).Cells(3).Value
            unitario = DataGridView1.Rows(riga).Cells(0).Value
            quantità = DataGridView1.Rows(riga).Cells(1).Value
            unita = DataGridView1.Rows(riga).Cells(2).Value
            sconto = DataGridView1.Rows(riga).Cells(4).Value
            aliquota = DataGridView1.Rows(riga).Cells(6).Value
            idarticolo = DataGridView1.Rows(riga).Cells(7).Value
            ' Only these four codes set iVa; any other code, such as "0", saves 0.
            iVa = 0
            ' Example: code "10" gives 0.1, and "Esente" or an unknown code gives 0. CStr converts
            ' the value with the current culture's decimal separator.
            If aliquota = "4" Then
                iVa = 0.04
            End If

            If aliquota = "10" Then
                iVa = 0.1
            End If

            If aliquota = "20" Then
                iVa = 0.2
            End If

            If aliquota = "Esente" Then
                iVa = 0
            End If
            ' Each row gets IDfattura written into the SQL text. The seven ? marks are filled in the
            ' order the parameters are added, not by their names.
            strSQL = "INSERT INTO ContenutoDDT (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE) VALUES (" & IDfattura & ",?,?,?,?,?,?,?)"
            Dim dA7 As New OleDbCommand(strSQL, objConnection)
            dA7.Transaction = transazione
            ' If() turns empty cells, which hold Nothing, into empty strings before they are
            ' passed as parameters.
            dA7.Parameters.AddWithValue("@Descrizione", If(descrizione, String.Empty))
            dA7.Parameters.AddWithValue("@Un", If(unitario, String.Empty))
            dA7.Parameters.AddWithValue("@Quantita", If(quantità, String.Empty))
            dA7.Parameters.AddWithValue("@PrezzoUni", If(sconto, String.Empty))
            dA7.Parameters.AddWithValue("@AliquotaIVA", CStr(iVa))
            dA7.Parameters.AddWithValue("@Sconto", If(idarticolo, String.Empty))
            dA7.Parameters.AddWithValue("@CODICE", If(unita, String.Empty))
            Dim dA8 As OleDbDataAdapter
            dA8 = dA7.ExecuteScalar
        Next
        ' After the commit the variable is cleared, so generr will not call Rollback on a finished
        ' transaction.
        transazione.Commit()
        transazione = Nothing
        ' The flag is set before the log insert. An error there still goes to generr, but the
        ' lines stay saved and Button6 still shows its message.
        DDTSalvato = True
        'inserisce el righe in DB
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim txt As String
        ' The user name for the log is read from TextBox6 on the Principale form.
        txt = Principale.TextBox6.Text
        strSQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (?,?,?,?);"
        Dim cdm2 As New OleDbCommand(strSQL, objConnection)
        cdm2.Parameters.AddWithValue("@Data", CStr(Now.Date))
        ' The time is stored as unpadded text, for example "14:7" at seven minutes past two in the
        ' afternoon.
        cdm2.Parameters.AddWithValue("@Ora", Now.Hour & ":" & Now.Minute)
        cdm2.Parameters.AddWithValue("@Testo", "Modificata la Fattura N°" & ComboBox7.Text & " del " & ComboBox1.Text)
        cdm2.Parameters.AddWithValue("@Utente", txt)
        Dim da6 As OleDbDataAdapter

        da6 = cdm2.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        dSB.Close()
11:     'Chiude la connessione
        If (objConnection.State = ConnectionState.Open) Then
            objConnection.Close()
        End If


        Exit Sub
13:     'routine gestione errori generalizzata
generr:
        ' Rolls back only while the line replacement is still pending, so a failure after the
        ' DELETE keeps the previously saved lines.
        If transazione IsNot Nothing Then transazione.Rollback()
        ' Closing here lets the next call's unconditional Open succeed.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        'incolonna su un'unica stringa gli elementi della stringa array che contengono informazioni sull'errore
        Dim messaggio As String


        messaggio = "Unexpected error" &
            Err.Number().ToString() &
            " in Form " &
            Me.Name.ToString() &
            vbNewLine &
            "Contattare il Fornitore del Software per segnalare l'errore."

        MsgBox(messaggio, MsgBoxStyle.OkOnly)


        'Apre un file di testo col nome Application.StartupPath & "\Error.log" 
        'per accodare il messaggio regolarmente completo che verrà mostrato in seguito
        Dim fp As String 'sarà il percorso completo del file di testo
        fp = Application.StartupPath & "\Error.log"
        messaggio = DateTime.Now.Day.ToString() & "/" &
            DateTime.Now.Month.ToString() & "/" &
            DateTime.Now.Year.ToString() &
            " Ora:" &
            DateTime.Now.Hour &
            ":" &
            DateTime.Now.Minute &
            " - Error Number: " & Err.Number &
            " Line:" & Err.Erl &
            " in Form " & Me.Name.ToString() &
            " - Descrizione Tecnica: " & Err.Description & vbNewLine
        System.IO.File.AppendAllText(fp, messaggio)

    End Sub

    Private Sub TextBox15_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        ' A key passes only if it is a digit, backspace (code 8) or the comma (code 44); every
        ' other key is dropped.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox15_MouseClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        ' Clears the "0,00" placeholder on click so the user types a fresh value, while any other
        ' content is left as it is.
        If TextBox15.Text = "0,00" Then
            TextBox15.Text = ""
        End If
    End Sub

    Private Sub TextBox16_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        ' Same filter as TextBox15: digits, backspace and the comma.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox16_MouseClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        ' Same placeholder clearing as TextBox15.
        If TextBox16.Text = "0,00" Then
            TextBox16.Text = ""
        End If
    End Sub

    Private Sub TextBox17_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        ' Same filter as TextBox15.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox17_MouseClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        ' Same placeholder clearing as TextBox15.
        If TextBox17.Text = "0,00" Then
            TextBox17.Text = ""
        End If
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged_1(sender As System.Object, e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' The "Selezionare" placeholder does nothing. A real year enables the month list and
        ' refills it, then empties and locks the number combo. It also wipes the grid and customer
        ' fields without asking for confirmation.
        If ComboBox1.Text = "Selezionare" Then
        Else
            ComboBox9.Enabled = True
            riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            cancellafattura()
        End If
    End Sub

End Class
