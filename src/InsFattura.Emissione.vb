' Writes the invoice shown on the form into the local OLE DB database, filters typing in the three
' amount fields, and decides how the form is filled when it opens. emettifattura opens
' objConnection and calls numerofattura. It then starts one transaction and inserts, in order: the
' Fatture row, an IntestazioneFattura row built from DatiFatture, an IvaFatture row, the
' ClienteFattura row, one ContenutoFattura row per grid row, a Table01 note, an optional Table03
' agent row and an Operazioni entry, and commits only at the end. The Fatture ID read back after
' the first insert keys every later row. The Shown handler reads Principale.FattureINS and picks a
' loader such as CaricaDaSchedaCliente.
Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class InsFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' TextBox1 holds the invoice number and TextBox2 its date. emettifattura converts both
    ''' implicitly, so non-numeric or unparsable text raises and goes to its error handler.
    ''' </summary>
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' TextBox15 to TextBox17 feed the ST, SIN and SIM columns. Their KeyPress handlers admit only
    ''' digits, comma and backspace.
    ''' </summary>
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Every statement runs on objConnection under the transaction tran. An error at any step jumps
    ''' to ErrorHandler before Commit, so the rows inserted so far are not committed.
    ''' </summary>
    Private Sub emettifattura()

        On Error GoTo ErrorHandler
        Dim strSQL As String
        Dim TestoAggiunto As String = "NO"
        Dim un As String
        Dim quant As String
        Dim sconto As String
        Dim prezzo As String
        Dim prezzoivato As String
        Dim sommaprezzo2 As String
        Dim desc As String
        Dim iva As String
        Dim prendiIDfattura As OleDb.OleDbDataReader
        Dim controllofattura As OleDb.OleDbDataReader
        Dim cmdRecupera As OleDbCommand
        Dim oleDbSelect As OleDbCommand
        '20/10/2011 ID X fatture
        Dim giorno_Date As DateTime = System.DateTime.Today
        Dim giorno_Date2 As DateTime = giorno_Date.Date
        ' Keeps the first ten characters of today's date text, which is the date part under a
        ' day/month/year culture. This becomes DataPag when CheckBox3 is unchecked.
        Dim giorno_Datep As String = giorno_Date2.ToString().Substring(0, 10)

        ' When CheckBox3 is checked, Pagata is stored as "SI" and DataPag comes from
        ' DateTimePicker1 without zero padding, so day 5 of month 3 gives "5/3/" followed by the
        ' year.
        If CheckBox3.Checked Then
            TestoAggiunto = "SI"
            giorno_Datep = DateTimePicker1.Value.Day & "/" & DateTimePicker1.Value.Month & "/" & DateTimePicker1.Value.Year
        End If

        Dim oldcmd As OleDb.OleDbCommand
        Dim newcmd As OleDb.OleDbCommand
        Dim cmdCerca1 As OleDbCommand
        Dim riga As OleDb.OleDbDataReader

        Dim Destinatario As String = ""
        Dim Via As String = ""
        Dim N As String = ""
        Dim Cap As String = ""
        Dim Citta As String = ""
        Dim Provincia As String = ""
        Dim Stato As String = ""
        Dim Piva As String = ""
        Dim CF As String = ""
        Dim Reg As String = ""

        Dim Destinatario_Sede As String
        Dim Via_Sede As String
        Dim N_Sede As String
        Dim Cap_Sede As String
        Dim Citta_Sede As String

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        numerofattura()
        ' The state is checked again after numerofattura, so BeginTransaction always runs on an
        ' open connection.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim tran As OleDbTransaction = objConnection.BeginTransaction()

        Dim numero As Integer
        ' numero starts as the typed invoice number. After the first insert it is replaced by the
        ' generated Fatture ID, and every later row uses that ID.
        numero = TextBox1.Text
        Dim earlierDate1 As DateTime = TextBox2.Text
        Dim ventuno As Integer
        Dim pippa As Integer
        Dim franco As Integer
        ventuno = earlierDate1.Day
        pippa = earlierDate1.Month
        franco = earlierDate1.Year
        ' Quotes are doubled in the control itself so the text can sit inside the SQL literal.
        ' They are undone right after the insert.
        ComboBox4.Text = ComboBox4.Text.Replace("'", "''")
        strSQL = "INSERT INTO Fatture (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione,Pagata,DataPag) VALUES (" & _
            TextBox1.Text & "," & ventuno & "," & pippa & "," & franco & ",'" & ComboBox4.Text & "','" & TextBox15.Text.Replace("'", "''") & _
            "','" & TextBox16.Text.Replace("'", "''") & "','" & TextBox17.Text.Replace("'", "''") & "','" & ComboBox6.Text.Replace("'", "''") & "','" & ComboBox7.Text.Replace("'", "''") & "','" & _
            TestoAggiunto & "','" & giorno_Datep & "')"

        cmdCerca1 = New OleDbCommand(strSQL, objConnection, tran)
        Dim myDa12 As OleDbDataAdapter = cmdCerca1.ExecuteScalar
        ComboBox4.Text = ComboBox4.Text.Replace("''", "'")
        ' The new row is found by Numero, Anno and Numerazione. If no row matches, reading field 0
        ' raises and control goes to ErrorHandler.
        strSQL = "SELECT ID FROM Fatture WHERE Numero=" & TextBox1.Text & " AND Anno=" & franco & " AND Numerazione='" & ComboBox7.Text.Replace("'", "''") & "'"
        oleDbSelect = New OleDbCommand(strSQL, objConnection, tran)
        prendiIDfattura = oleDbSelect.ExecuteReader()
        prendiIDfattura.Read()
        numero = prendiIDfattura(0)
        prendiIDfattura.Close()

        strSQL = "SELECT count(*) FROM DatiFatture"
        cmdRecupera = New OleDbCommand(strSQL, objConnection, tran)
        controllofattura = cmdRecupera.ExecuteReader()
        controllofattura.Read()
        Dim controfatt As Object = controllofattura(0)
        controllofattura.Close()
        ' The issuer fields are loaded only when DatiFatture holds exactly one row. With zero or
        ' several rows, the header is inserted with the empty strings set above.
        If controfatt = 1 Then
            strSQL = "SELECT * FROM DatiFatture"
            cmdRecupera = New OleDbCommand(strSQL, objConnection, tran)
            Dim Rifai As OleDbDataReader = cmdRecupera.ExecuteReader()
            Rifai.Read()

            Destinatario = Rifai(1).ToString
            Via = Rifai(2).ToString
            N = Rifai(3).ToString
            Cap = Rifai(4).ToString
            Citta = Rifai(5).ToString
            Provincia = Rifai(6).ToString
            Stato = Rifai(7).ToString
            Piva = Rifai(8).ToString
            CF = Rifai(9).ToString
            Reg = Rifai(10).ToString
            Destinatario = Destinatario.Replace("'", "''")
            Via = Via.Replace("'", "''")
            N = N.Replace("'", "''")
            Cap = Cap.Replace("'", "''")
            Citta = Citta.Replace("'", "''")
            Provincia = Provincia.Replace("'", "''")
            Stato = Stato.Replace("'", "''")
            Piva = Piva.Replace("'", "''")
            CF = CF.Replace("'", "''")
            Reg = Reg.Replace("'", "''")
            Rifai.Close()
        End If
        strSQL = "INSERT INTO IntestazioneFattura (Fattura,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (" & _
            numero & ",'" & Destinatario & "','" & Via & "','" & N & "','" & Cap & "','" & Citta & "','" & _
            Provincia & "','" & Stato & "','" & Piva & "','" & CF & "','" & Reg & "')"
        newcmd = New OleDbCommand(strSQL, objConnection, tran)
        Dim myDa10 As OleDbDataAdapter = newcmd.ExecuteScalar
        ' The four rates are written unquoted, so each IVA text must read as a number to the SQL
        ' parser.
        strSQL = "INSERT INTO IvaFatture (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & _
            numero & "," & Principale.IVA1.Text & "," & Principale.IVA2.Text & "," & Principale.IVA3.Text & "," & Principale.IVA4.Text & ")"
        newcmd = New OleDbCommand(strSQL, objConnection, tran)
        Dim myDa13 As OleDbDataAdapter = newcmd.ExecuteScalar
        Dim IDcliente As String = ""
        ' Immediata = 0 means the customer was picked in ComboBox1, and its ID comes from the
        ' CLIENTE list at the same index. Otherwise the ID is 0.
        If Immediata = 0 Then
            IDcliente = CLIENTE(ComboBox1.SelectedIndex)
        Else
            IDcliente = 0
        End If

        strSQL = "SELECT count(*) FROM Anagrafica WHERE ID=" & IDcliente & ""
        oldcmd = New OleDbCommand(strSQL, objConnection, tran)
        riga = oldcmd.ExecuteReader()
        riga.Read()
        Dim contaCliente As Object = riga(0)
        riga.Close()
        ' With exactly one Anagrafica row, the customer is copied from the database by column
        ' ordinal. Any other count falls back to the fields on the form.
        If contaCliente = 1 Then

            strSQL = "SELECT * FROM Anagrafica WHERE ID=" & IDcliente & ""
            oldcmd = New OleDbCommand(strSQL, objConnection, tran)
            Dim riga2 As OleDb.OleDbDataReader
            riga2 = oldcmd.ExecuteReader()
            riga2.Read()
            Destinatario_Sede = riga2(1).ToString
            Destinatario = riga2(2).ToString
            Via = riga2(3).ToString
            Via_Sede = riga2(8).ToString
            N_Sede = riga2(9).ToString
            Cap_Sede = riga2(10).ToString
            Citta_Sede = riga2(7).ToString
            Provincia = riga2(17).ToString
            Piva = riga2(4).ToString
            Reg = riga2(31).ToString
            Reg = Reg.Replace("'", "''")
            Stato = riga2(11).ToString
            Destinatario = Destinatario.Replace("'", "''")
            Destinatario_Sede = Destinatario_Sede.Replace("'", "''")
            Via = Via.Replace("'", "''")
            Via_Sede = Via_Sede.Replace("'", "''")
            N_Sede = N_Sede.Replace("'", "''")
            Cap_Sede = Cap_Sede.Replace("'", "''")
            Citta_Sede = Citta_Sede.Replace("'", "''")
            Provincia = Provincia.Replace("'", "''")
            Piva = Piva.Replace("'", "''")
            Stato = Stato.Replace("'", "''")
            riga2.Close()

            Dim intesta
            intesta = ""
            ' "R" or "CN" goes into Intestazione. Here "R" is also used when Immediata is 1 and
            ' TextBox20 is filled, even if RadioButton2 is checked.
            If RadioButton1.Checked Then
                intesta = "R"
            Else
                intesta = "CN"
                If Immediata = 1 And TextBox20.Text <> "" Then
                    intesta = "R"
                End If
            End If
            strSQL = "INSERT INTO ClienteFattura (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & _
                numero & ",'" & Destinatario_Sede & "','" & Destinatario & "','" & Via & "','" & Via_Sede & "','" & N_Sede & "','" & Cap_Sede & "','" & Citta_Sede & "','" & Provincia & "','" & Piva & "','" & Stato & "','" & Reg & "','" & intesta & "')"
            oldcmd = New OleDbCommand(strSQL, objConnection, tran)
            Dim ackk3 As OleDbDataAdapter = oldcmd.ExecuteScalar

        Else
            ' The warning appears only when a real customer ID was chosen but its row is gone.
            ' With ID 0 the form data is used silently.
            If IDcliente <> 0 Then
                MsgBox("I Dati del Cliente sono stati rimossi dal DataBase!" & vbCr & "La fattura sarà emessa con i dati visualizzati.", MsgBoxStyle.Exclamation)
            End If
            ' Doubling quotes in the controls fires the TextChanged handlers of TextBox19, 20 and
            ' 21. No field changes between empty and filled, so the recipient controls stay as
            ' they were. The restore after the insert brings the shown text back.
            ComboBox1.Text = ComboBox1.Text.Replace("'", "''")
            TextBox8.Text = TextBox8.Text.Replace("'", "''")
            TextBox3.Text = TextBox3.Text.Replace("'", "''")
            TextBox4.Text = TextBox4.Text.Replace("'", "''")
            TextBox5.Text = TextBox5.Text.Replace("'", "''")
            TextBox6.Text = TextBox6.Text.Replace("'", "''")
            TextBox7.Text = TextBox7.Text.Replace("'", "''")
            TextBox9.Text = TextBox9.Text.Replace("'", "''")
            TextBox20.Text = TextBox20.Text.Replace("'", "''")
            TextBox19.Text = TextBox19.Text.Replace("'", "''")
            TextBox21.Text = TextBox21.Text.Replace("'", "''")
            TextBox22.Text = TextBox22.Text.Replace("'", "''")
            TextBox18.Text = TextBox18.Text.Replace("'", "''")
            Dim intesta
            intesta = ""
            If RadioButton1.Checked Then
                intesta = "R"
            Else
                intesta = "CN"

            End If

            strSQL = "INSERT INTO ClienteFattura (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & _
                     numero & ",'" & TextBox20.Text & "','" & TextBox19.Text & "','" & TextBox21.Text & "','" & TextBox4.Text & "','" & TextBox5.Text & "','" & TextBox7.Text & "','" & TextBox3.Text & "','" & TextBox8.Text & "','" & TextBox9.Text & "','" & TextBox18.Text & "','" & TextBox22.Text & "','" & intesta & "')"
            oldcmd = New OleDbCommand(strSQL, objConnection, tran)
            Dim ackk3 As OleDbDataAdapter = oldcmd.ExecuteScalar
            ComboBox1.Text = ComboBox1.Text.Replace("''", "'")
            TextBox8.Text = TextBox8.Text.Replace("''", "'")
            TextBox3.Text = TextBox3.Text.Replace("''", "'")
            TextBox4.Text = TextBox4.Text.Replace("''", "'")
            TextBox5.Text = TextBox5.Text.Replace("''", "'")
            TextBox6.Text = TextBox6.Text.Replace("''", "'")
            TextBox7.Text = TextBox7.Text.Replace("''", "'")
            TextBox9.Text = TextBox9.Text.Replace("''", "'")
            TextBox20.Text = TextBox20.Text.Replace("''", "'")
            TextBox19.Text = TextBox19.Text.Replace("''", "'")
            TextBox21.Text = TextBox21.Text.Replace("''", "'")
            TextBox22.Text = TextBox22.Text.Replace("''", "'")
            TextBox18.Text = TextBox18.Text.Replace("''", "'")
        End If

        ' One ContenutoFattura row per grid row, bound by cell index. The grid column order must
        ' match these positions. With no rows, the invoice is stored without lines.
        With DataGridView1
            For i = 0 To .RowCount - 1
                iva = .Rows(i).Cells(3).Value
                un = .Rows(i).Cells(0).Value
                quant = .Rows(i).Cells(1).Value
                prezzo = .Rows(i).Cells(2).Value
                sconto = .Rows(i).Cells(4).Value
                prezzoivato = .Rows(i).Cells(9).Value
                desc = .Rows(i).Cells(6).Value
                sommaprezzo2 = .Rows(i).Cells(7).Value
                iva = iva.Replace("'", "''")
                ' Cell 6 is divided by 100, so 22 becomes 0.22. It is concatenated using the
                ' current culture, so it can be written as "0,22".
                Dim IVA2 As Double = (DataGridView1.Rows(i).Cells(6).Value / 100)
                un = un.Replace("'", "''")
                strSQL = "INSERT INTO ContenutoFattura (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & _
                         numero & ",'" & iva & "','" & un & "','" & quant & "','" & sconto & "','" & IVA2 & "','" & sommaprezzo2 & "','" & prezzo & "','" & prezzoivato & "')"
                oldcmd = New OleDbCommand(strSQL, objConnection, tran)
                Dim myDa3 As OleDbDataAdapter = oldcmd.ExecuteScalar
            Next
        End With


        ''''''''''''''''''''''''ARTICOLO
        'Leggo ID Fattura appena inserito
        '04/07/2009
        strSQL = "SELECT max(ID) FROM Fatture"
        oldcmd = New OleDbCommand(strSQL, objConnection, tran)
        Dim dr As OleDbDataReader = oldcmd.ExecuteReader()
        dr.Read()
        Dim PROVA As Integer
        ' PROVA carries the generated Fatture ID into the note, agent and update statements below.
        PROVA = numero
        dr.Close()

        Dim TextBox231 As String
        TextBox231 = TextBox23.Text
        TextBox231 = TextBox231.ToString.Replace("'", "''")
        ' A note row is written even when TextBox23 is empty. CampoA1 holds the invoice ID as
        ' text.
        strSQL = "INSERT INTO Table01 (CampoA1,CampoA2) VALUES ('" & PROVA & "','" & TextBox231 & "')"
        Dim newcmd2 As OleDbCommand = New OleDbCommand(strSQL, objConnection, tran)
        Dim myDa6 As OleDbDataAdapter = newcmd2.ExecuteScalar
        Dim generoartiva As String
        Dim generoartiva2 As String

        ' The agent block runs only while ComboBox6 is visible. Otherwise ARTIVA keeps the
        ' ComboBox6 text written in the first insert.
        If ComboBox6.Visible = True Then
            'aggiorno articoloIVA
            generoartiva = ""
            generoartiva2 = ""
            generoartiva = ComboBox6.Text.Replace("'", "''")
            TextBox13.Text = TextBox13.Text.Replace("'", "''")
            ' Typographic apostrophes are also doubled as straight ones. The restore below turns
            ' them into a single straight apostrophe, so "a’b" ends up as "a'b" both in the field
            ' and in Note1.
            TextBox13.Text = TextBox13.Text.Replace("’", "''")

            generoartiva2 = TextBox13.Text
            TextBox13.Text = TextBox13.Text.Replace("''", "'")

            strSQL = "INSERT INTO Table03 (Codice,CampoA1,Note1) VALUES ('" & PROVA.ToString & "','" & generoartiva & "','" & generoartiva2 & "')"
            newcmd2 = New OleDbCommand(strSQL, objConnection, tran)
            Dim Daaaaa As OleDbDataAdapter = newcmd2.ExecuteScalar

            'articoloIVA
            strSQL = "SELECT ID FROM Table03 WHERE Codice='" & PROVA & "'"
            oleDbSelect = New OleDbCommand(strSQL, objConnection, tran)
            Dim prendiIDartiva As OleDbDataReader = oleDbSelect.ExecuteReader()
            prendiIDartiva.Read()
            Dim artivaID As Object
            artivaID = prendiIDartiva(0)
            prendiIDartiva.Close()


            ' ARTIVA is overwritten with the ID of the Table03 row just found by Codice, linking
            ' the invoice to its agent record.
            strSQL = "UPDATE Fatture SET ARTIVA='" & artivaID.ToString & "' WHERE ID=" & PROVA & ""
            Dim newcmd3 As OleDbCommand = New OleDbCommand(strSQL, objConnection, tran)
            Dim Daaaaa3 As OleDbDataAdapter = newcmd3.ExecuteScalar
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim noteop As String
        noteop = Principale.TextBox6.Text
        noteop = noteop.Replace("'", "''")

        ' Hour and minute are joined without padding, so 9:05 is logged as "9:5". The text cites
        ' the typed number and date, not the generated ID.
        strSQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & _
        "','Emessa la Fattura N°" & TextBox1.Text & " del " & TextBox2.Text & "','" & noteop & "');"

        Dim newcmd4 As OleDbCommand = New OleDbCommand(strSQL, objConnection, tran)
        Dim Daaaaa4 As OleDbDataAdapter = newcmd4.ExecuteScalar
        ' Nothing above becomes permanent before this Commit. An error earlier leaves every insert
        ' of this invoice uncommitted.
        tran.Commit()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        riga.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' Reset only after a full success, since any error jumps past this line.
        Immediata = 0
' The normal path also falls through to this label. Err.Number is 0 there, so nothing runs.
ErrorHandler:
        ' Gestione errori attraverso file di log e avviso a video.
        If Err.Number <> 0 Then
            ' La chiusura della connessione annulla la transazione in sospeso e i lettori aperti.
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            MsgBox("Unexpected error" & Err.Number.ToString() & " in Form " & Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")   'Show message to advise programmers
            ' The log line has day/month/year, hour:minute, the error number, Erl and the
            ' description, so a failing step can be traced.
            Dim path As String = Application.StartupPath & "\Error.log"
            ' This text is always added, making the file longer over time
            ' if it is not deleted.
            File.AppendAllText(path, DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour.ToString() & ":" & DateTime.Now.Minute.ToString & " - Error Number: " & Err.Number.ToString() & " Line:" & Err.Erl.ToString & " in Form " & Name.ToString() & " - Descrizione Tecnica: " & Err.Description.ToString & vbCrLf)
        Else

        End If
    End Sub

    Private Sub TextBox15_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        ' Keeps digits, backspace (8) and comma (44). A typed "." or letter is swallowed, so
        ' decimals must use a comma, for example "12,50".
        If Not IsNumeric(e.KeyChar) And (Not (Asc(e.KeyChar) = 8)) And (Not (Asc(e.KeyChar) = 44)) Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox15_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        ' Clears the "0,00" placeholder on click so a new amount can be typed. Any other content
        ' is left alone.
        If TextBox15.Text = "0,00" Then
            TextBox15.Text = ""
        End If
    End Sub

    Private Sub TextBox16_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        ' Same key filter as TextBox15, for the SIN amount.
        If Not IsNumeric(e.KeyChar) And (Not (Asc(e.KeyChar) = 8)) And (Not (Asc(e.KeyChar) = 44)) Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox16_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        ' Same placeholder clearing as TextBox15.
        If TextBox16.Text = "0,00" Then
            TextBox16.Text = ""
        End If
    End Sub

    Private Sub TextBox17_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        ' Same key filter as TextBox15, for the SIM amount.
        If Not IsNumeric(e.KeyChar) And (Not (Asc(e.KeyChar) = 8)) And (Not (Asc(e.KeyChar) = 44)) Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox17_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        ' Same placeholder clearing as TextBox15.
        If TextBox17.Text = "0,00" Then
            TextBox17.Text = ""
        End If
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub


    Private Sub InsFattura_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' controlloDS runs before anything else here. In demo mode, signalled by TextDEMO "1",
        ' Button11 is disabled, which blocks typing a new invoice number.
        controlloDS()
        If Principale.TextDEMO.Text = "1" Then
            Button11.Enabled = False
        Else
            Button11.Enabled = True
        End If
        If Principale.FattureINS.Text = "Menu" Then


        End If
        ' Each FattureINS value starts at most one loader. "Menu" or any other value leaves the
        ' form as designed.
        If Principale.FattureINS.Text = "DaSchedaCliente" Then
            CaricaDaSchedaCliente()
        End If
        If Principale.FattureINS.Text = "NoleggioUno" Then
            DaNoleggioSingola()
        End If
        If Principale.FattureINS.Text = "NoleggioBlocco" Then
            DaNoleggioBlocco()
        End If
    End Sub


End Class
