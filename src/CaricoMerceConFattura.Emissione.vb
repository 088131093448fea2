' Registers an incoming invoice and its dependent rows through the shared OleDb connection
' objConnection. Emettifattura gets a number from numerofattura and inserts the FattureR header.
' It then reads back the header's ID and uses that ID as the link value for the
' IntestazioneFatturaR, IvaFattureR and ClienteFatturaR rows, for one ContenutoFatturaR row per
' grid row, and for a final Operazioni log row. Heading data comes from DatiFatture, and the
' counterpart's data comes from Anagrafica or, failing that, from the form's text boxes. Button9
' rescales the amount in TextBox28 and enables Button7 and Button10 only while the VAT-inclusive
' amount does not exceed price times quantity.
Imports System.Data.OleDb
Imports System.IO
Imports System.Math

Partial Public Class CaricoMerceConFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Anagrafica IDs looked up by ComboBox1.SelectedIndex, so they must be stored in the same
    ''' order as the combo items; an index of -1 or one past the end raises an error that
    ''' Emettifattura's handler catches.
    ''' </summary>
    Dim CLIENTE() As Integer

    Friend WithEvents Button9 As System.Windows.Forms.Button
    ''' <summary>
    ''' Enabled or disabled together with Button10 by the amount check in Button9_Click.
    ''' </summary>
    Friend WithEvents Button7 As System.Windows.Forms.Button


    ''' <summary>
    ''' Returns the next number for the year chosen in DateTimePicker2 among FattureR rows whose Numerazione
    ''' is empty. On error it logs, shows a message and returns Nothing, which becomes 0 when
    ''' assigned to an Integer. The connection is left open for the caller.
    ''' </summary>
    Function numerofattura() 'Resituisce il numero della Fattura da Registrare
        ' Any runtime error jumps to ErrorHandler, which resumes at AFTER_ERROR and leaves the
        ' function without assigning a return value.
        On Error GoTo ErrorHandler:
        Dim Anno As Integer
        Dim DataODierna As Date
        DataODierna = Now.Date
        Anno = DateTimePicker2.Value.Year
        Dim UltimoNumero As Integer

        Dim cmd As OleDbCommand
        cmd = New OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmd.Connection = objConnection
        Dim dbSQL As String

        ' Numbering is per year and counts only rows with empty Numerazione, the same filter used
        ' by the INSERT and the ID lookup in Emettifattura. Example: numbers 3, 5 and 9 in that
        ' year give count 3 and max 9, so 10 is returned.
        dbSQL = "SELECT count(*) FROM FattureR WHERE Anno=" & Anno & " AND Numerazione=''"
        Dim command As New OleDbCommand(dbSQL, objConnection)

        Dim reads As OleDbDataReader = command.ExecuteReader
        reads.Read
        Dim count As Object = reads.Item(0)
        reads.Close()
        ' The count is checked first because MAX over no rows yields DBNull, which cannot be
        ' converted to Integer. With no rows UltimoNumero stays 0 and the function returns 1.
        If count = 0 Then
            UltimoNumero = count
        Else
            dbSQL = "SELECT max(numero) FROM FattureR WHERE Anno=" & Anno & " AND Numerazione=''"
            Dim command3 As OleDbCommand = New OleDbCommand(dbSQL, objConnection)
            Dim ultimnumero As OleDbDataReader = command3.ExecuteReader
            ultimnumero.Read
            UltimoNumero = ultimnumero.Item(0)
            ultimnumero.Close()
        End If
        ' The next number is always max plus one, so gaps left by deleted rows are never reused.
        Return UltimoNumero + 1
AFTER_ERROR:

        Exit Function

ErrorHandler:
        ' Err.Number is nonzero for a real error. The log line uses unpadded day, month, hour and
        ' minute values, for example 5/3 and 9:7.
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & _
            " in Form " & Me.Name.ToString() & vbNewLine & _
            "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim errorfile As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            Dim errortext As String() = {DateTime.Now.Day.ToString, "/", DateTime.Now.Month.ToString, "/", DateTime.Now.Year.ToString, _
                                         " Ora:", DateTime.Now.Hour, ":", DateTime.Now.Minute, " - Error Number: ", Err.Number, " Line:", Err.Erl, " in Form ", Me.Name.ToString, " - Descrizione Tecnica: ", Err.Description, vbNewLine}
            ' AppendAllText creates Error.log beside the executable if it does not exist yet.
            File.AppendAllText(errorfile, String.Concat(errortext))
            Resume AFTER_ERROR
        Else
            Resume AFTER_ERROR
        End If

    End Function
    ''' <summary>
    ''' Runs the inserts in a fixed order: the FattureR header first, because every later row needs
    ''' its ID. Then come the heading, the VAT rates, the counterpart data, the detail lines and the
    ''' log entry. Nothing is wrapped in a transaction, so an error midway leaves the rows already
    ''' inserted in place.
    ''' </summary>
    Private Sub Emettifattura()
        On Error GoTo ErrorHandler:

        Dim MesiRicorrenti As String
        MesiRicorrenti = "NO"
        Dim DataNow As String
        DataNow = Now.Date.ToString.Substring(0, 10)
        ' When CheckBox4 is checked, Pagata gets "SI" and DataPag gets DateTimePicker3's date as
        ' unpadded d/m/yyyy. Otherwise it gets the first ten characters of today's date string,
        ' whose layout depends on the current culture.
        If CheckBox4.Checked = True Then
            MesiRicorrenti = "SI"
            DataNow = DateTimePicker3.Value.Day & "/" & DateTimePicker3.Value.Month & "/" & DateTimePicker3.Value.Year
        End If

        Dim cmd As OleDbCommand
        Dim cmd2 As OleDbCommand
        Dim cmd3 As OleDbCommand
        Dim cmd4 As OleDbCommand
        Dim cmd5 As OleDbCommand
        Dim cmd6 As OleDbCommand
        Dim da As OleDbDataAdapter
        Dim da3 As OleDbDataAdapter
        Dim da4 As OleDbDataAdapter
        Dim da5 As OleDbDataAdapter
        Dim da6 As OleDbDataAdapter
        Dim dbSQL As String
        Dim reader1 As OleDb.OleDbDataReader

        Dim NOMEDELCLIENTE As String = ""
        Dim ViaClienteDaFatturare As String = ""
        Dim CAPClienteDaFatturare As String = ""
        Dim CITTAClienteDaFatturare As String = ""
        Dim PrClienteDaFatturare As String = ""
        Dim StatoClienteDaFatturare As String = ""
        Dim PIVAClienteDaFatturare As String = ""
        Dim CODFISClienteDaFatturare As String = ""
        Dim REGClienteDaFatturare As String = ""
        Dim LOGOClienteDaFatturare As String = ""
        Dim da7 As OleDbDataAdapter
        Dim cmd7 As OleDbCommand

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' The first result is discarded. Nothing is inserted between the two calls, so both calls
        ' compute the same number. numerofattura leaves the connection open, and the check below
        ' reopens it only if it was closed.
        Me.numerofattura()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' If numerofattura hits an error it returns Nothing, which arrives here as 0.
        Dim NumFattura As Integer = numerofattura()

        Dim Giorno As Integer
        Dim Mese As Integer
        Dim Anno As Integer

        Giorno = DateTimePicker2.Value.Day
        Mese = DateTimePicker2.Value.Month
        Anno = DateTimePicker2.Value.Year
        ' Numerazione is written as '' so that this row falls inside the sequence that
        ' numerofattura counts. TextBox34's text is quote-doubled because it is the only free text
        ' in the statement.
        dbSQL = "INSERT INTO FattureR (Numero,NumeroRBis,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione,Pagata,DataPag) VALUES (" & NumFattura & ",'" & TextBox34.Text.Replace("'", "''") & "'," & Giorno & "," & Mese & "," & Anno & ",'',0,0,0,'','','" & MesiRicorrenti & "','" & DataNow & "')"
        cmd = New OleDbCommand(dbSQL, objConnection)
        da = cmd.ExecuteScalar()

        ' The row just inserted is found again by number, year and empty Numerazione. From here on
        ' NumFattura holds the row's ID, not its number, and every child table uses that ID.
        dbSQL = "SELECT ID FROM FattureR WHERE Numero=" & NumFattura & " AND Anno=" & Anno & " AND Numerazione=''"
        cmd2 = New OleDbCommand(dbSQL, objConnection)
        reader1 = cmd2.ExecuteReader
        reader1.Read()
        NumFattura = reader1.Item(0)

        reader1.Close()
        '*****************INSERISCO LE INTESTAZIONI DELLE FATTURE*******************

        dbSQL = "SELECT count(*) FROM DatiFatture"
        Dim command5 As New OleDbCommand(dbSQL, objConnection)

        Dim reads As OleDbDataReader = command5.ExecuteReader
        reads.Read
        Dim count As Object = reads.Item(0)
        reads.Close()

        ' The heading is copied only when DatiFatture holds exactly one row. With zero or several
        ' rows every field stays empty, but an IntestazioneFatturaR row is still inserted.
        If count = 1 Then
            dbSQL = "SELECT * FROM DatiFatture"

            Dim command6 As New OleDbCommand(dbSQL, objConnection)
            Dim reader9 As OleDbDataReader = command6.ExecuteReader
            reader9.Read()

            ' Fields are read by ordinal from SELECT *, so they depend on DatiFatture's column
            ' order; ordinal 0 is skipped.
            NOMEDELCLIENTE = reader9.Item(1).ToString()
            ViaClienteDaFatturare = reader9.Item(2).ToString()
            CITTAClienteDaFatturare = reader9.Item(3).ToString()
            CAPClienteDaFatturare = reader9.Item(4).ToString()
            PrClienteDaFatturare = reader9.Item(5).ToString()
            StatoClienteDaFatturare = reader9.Item(6).ToString()
            PIVAClienteDaFatturare = reader9.Item(7).ToString()
            CODFISClienteDaFatturare = reader9.Item(8).ToString()
            REGClienteDaFatturare = reader9.Item(9).ToString()
            LOGOClienteDaFatturare = reader9.Item(10).ToString()


            ' Doubling single quotes lets each value sit inside a quoted SQL literal; for example,
            ' dell'Arco becomes dell''Arco.
            NOMEDELCLIENTE = NOMEDELCLIENTE.Replace("'", "''")
            ViaClienteDaFatturare = ViaClienteDaFatturare.Replace("'", "''")
            CITTAClienteDaFatturare = CITTAClienteDaFatturare.Replace("'", "''")
            CAPClienteDaFatturare = CAPClienteDaFatturare.Replace("'", "''")
            PrClienteDaFatturare = PrClienteDaFatturare.Replace("'", "''")
            StatoClienteDaFatturare = StatoClienteDaFatturare.Replace("'", "''")
            PIVAClienteDaFatturare = PIVAClienteDaFatturare.Replace("'", "''")
            CODFISClienteDaFatturare = CODFISClienteDaFatturare.Replace("'", "''")
            REGClienteDaFatturare = REGClienteDaFatturare.Replace("'", "''")
            LOGOClienteDaFatturare = LOGOClienteDaFatturare.Replace("'", "''")

            reader9.Close()
        End If

        ' Values are bound to the listed columns purely by position in the two lists.
        dbSQL = "INSERT INTO IntestazioneFatturaR (Fattura,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (" & NumFattura & ",'" & NOMEDELCLIENTE & "','" & ViaClienteDaFatturare & "','" & CITTAClienteDaFatturare & "','" & CAPClienteDaFatturare & "','" & PrClienteDaFatturare & "','" & StatoClienteDaFatturare & "','" & PIVAClienteDaFatturare & "','" & CODFISClienteDaFatturare & "','" & REGClienteDaFatturare & "','" & LOGOClienteDaFatturare & "')"
        cmd3 = New OleDbCommand(dbSQL, objConnection)
        da3 = cmd3.ExecuteScalar()

        ' OleDb binds ? placeholders by position, not by name, so the AddWithValue calls must stay
        ' in column order. The four rates are copied from Principale's IVA1 to IVA4 boxes as they
        ' read at that moment.
        dbSQL = "INSERT INTO IvaFattureR (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (?,?,?,?,?)"
        cmd4 = New OleDbCommand(dbSQL, objConnection)
        cmd4.Parameters.AddWithValue("@IDFattura", NumFattura)
        cmd4.Parameters.AddWithValue("@IVA1", My.Forms.Principale.IVA1.Text)
        cmd4.Parameters.AddWithValue("@IVA2", My.Forms.Principale.IVA2.Text)
        cmd4.Parameters.AddWithValue("@IVA3", My.Forms.Principale.IVA3.Text)
        cmd4.Parameters.AddWithValue("@IVA4", My.Forms.Principale.IVA4.Text)
        da4 = cmd4.ExecuteScalar()
        '*****************INSERISCO LE INTESTAZIONI DELLE FATTURE*******************

        Dim IDDelCliente As String = ""
        ' With Immediata at 0 the ID comes from the selected combo entry; otherwise ID 0 is looked
        ' up. The count below decides which branch supplies the counterpart data.
        If Immediata = 0 Then
            IDDelCliente = CLIENTE(Me.ComboBox1.SelectedIndex)
        Else
            IDDelCliente = 0
        End If
        dbSQL = "SELECT count(*) FROM Anagrafica WHERE ID=" & IDDelCliente & ""
        Dim command9 As New OleDbCommand(dbSQL, objConnection)

        ' reader10 stays open across all the later commands and is closed only near the end or in
        ' the handler.
        Dim reader10 As OleDbDataReader = command9.ExecuteReader
        reader10.Read()

        ' Exactly one Anagrafica match takes data from the table. Any other count falls back to
        ' the text boxes.
        If reader10.Item(0) = 1 Then
            Dim NOMEDELCLIENTE2 As String
            Dim CognomeDelCliente2bis As String
            Dim ViaClienteDaFatturare2bis As String
            Dim nViaClienteDaFatturare2bis As String
            Dim CAPClienteDaFatturare2bis As String
            Dim CITTAClienteDaFatturare2bis As String
            Dim PrClienteDaFatturare2bis As String
            Dim StatoClienteDaFatturare2bis As Object
            Dim PIVAClienteDaFatturare2bis As String
            Dim CODFISClienteDaFatturare2bis As String
            Dim REGClienteDaFatturare2bis As String
            dbSQL = "SELECT * FROM Anagrafica WHERE ID=" & IDDelCliente & ""
            Dim testo1 As New OleDbCommand(dbSQL, objConnection)

            Dim SelectCliente1 As OleDbDataReader = testo1.ExecuteReader
            SelectCliente1.Read()
            ' Anagrafica fields are taken by fixed ordinals (1, 2, 3, 8, 9, 10, 7, 17, 4, 31, 11),
            ' so changing that table's column order changes what is stored.
            CognomeDelCliente2bis = SelectCliente1.Item(1).ToString()
            NOMEDELCLIENTE2 = SelectCliente1.Item(2).ToString()
            ViaClienteDaFatturare2bis = SelectCliente1.Item(3).ToString()
            nViaClienteDaFatturare2bis = SelectCliente1.Item(8).ToString()
            CAPClienteDaFatturare2bis = SelectCliente1.Item(9).ToString()
            CITTAClienteDaFatturare2bis = SelectCliente1.Item(10).ToString()
            PrClienteDaFatturare2bis = SelectCliente1.Item(7).ToString()
            PIVAClienteDaFatturare2bis = SelectCliente1.Item(17).ToString()
            CODFISClienteDaFatturare2bis = SelectCliente1.Item(4).ToString()
            StatoClienteDaFatturare2bis = SelectCliente1.Item(31).ToString()
            REGClienteDaFatturare2bis = SelectCliente1.Item(11).ToString()
            nViaClienteDaFatturare2bis = nViaClienteDaFatturare2bis.Replace("'", "''")
            CognomeDelCliente2bis = CognomeDelCliente2bis.Replace("'", "''")
            NOMEDELCLIENTE2 = NOMEDELCLIENTE2.Replace("'", "''")
            ViaClienteDaFatturare2bis = ViaClienteDaFatturare2bis.Replace("'", "''")
            CAPClienteDaFatturare2bis = CAPClienteDaFatturare2bis.Replace("'", "''")
            CITTAClienteDaFatturare2bis = CITTAClienteDaFatturare2bis.Replace("'", "''")
            PrClienteDaFatturare2bis = PrClienteDaFatturare2bis.Replace("'", "''")
            PIVAClienteDaFatturare2bis = PIVAClienteDaFatturare2bis.Replace("'", "''")
            CODFISClienteDaFatturare2bis = CODFISClienteDaFatturare2bis.Replace("'", "''")
            StatoClienteDaFatturare2bis = StatoClienteDaFatturare2bis.Replace("'", "''")
            REGClienteDaFatturare2bis = REGClienteDaFatturare2bis.Replace("'", "''")
            SelectCliente1.Close()
            Dim Test As Object = ""
            ' Intestazione is "R" when RadioButton1 is checked, or when Immediata is 1 and
            ' TextBox20 is not empty; otherwise it is "CN".
            If RadioButton1.Checked Then
                Test = "R"
            Else
                Test = "CN"
                If Immediata = 1 And TextBox20.Text <> "" Then
                    Test = "R"
                End If
            End If
            ' As with the heading, values map to columns by position only.
            dbSQL = "INSERT INTO ClienteFatturaR (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & NumFattura & ",'" & CognomeDelCliente2bis & "','" & NOMEDELCLIENTE2 & "','" & ViaClienteDaFatturare2bis & "','" & nViaClienteDaFatturare2bis & "','" & CAPClienteDaFatturare2bis & "','" & CITTAClienteDaFatturare2bis & "','" & PrClienteDaFatturare2bis & "','" & PIVAClienteDaFatturare2bis & "','" & CODFISClienteDaFatturare2bis & "','" & REGClienteDaFatturare2bis & "','" & StatoClienteDaFatturare2bis & "','" & Test & "')"
            cmd5 = New OleDbCommand(dbSQL, objConnection)
            da5 = cmd5.ExecuteScalar()
        Else
            If Immediata = 0 Then
                ' The warning appears only for a counterpart picked from the list whose record is
                ' gone. With Immediata set, the fallback is silent.
                MsgBox("I Dati del Fornitore sono stati rimossi dal DataBase!" & Chr(13) & "La fattura sarà registrata con i dati visualizzati.", MsgBoxStyle.Exclamation)
            End If

            ' Quotes are doubled in the controls themselves so they can be concatenated into the
            ' INSERT, and the lines after it undo this. If the INSERT fails, the handler exits
            ' before the undo, and the boxes keep the doubled quotes.
            ComboBox4.Text = ComboBox4.Text.Replace("'", "''")
            TextBox27.Text = TextBox27.Text.Replace("'", "''")
            TextBox25.Text = TextBox25.Text.Replace("'", "''")
            TextBox24.Text = TextBox24.Text.Replace("'", "''")
            TextBox23.Text = TextBox23.Text.Replace("'", "''")
            TextBox17.Text = TextBox17.Text.Replace("'", "''")
            TextBox16.Text = TextBox16.Text.Replace("'", "''")
            TextBox20.Text = TextBox20.Text.Replace("'", "''")
            TextBox19.Text = TextBox19.Text.Replace("'", "''")
            TextBox21.Text = TextBox21.Text.Replace("'", "''")
            TextBox22.Text = TextBox22.Text.Replace("'", "''")
            TextBox18.Text = TextBox18.Text.Replace("'", "''")


            Dim Test As Object = ""
            ' Here the R/CN choice depends on RadioButton3 rather than RadioButton1.
            If RadioButton3.Checked Then
                Test = "R"
            Else
                Test = "CN"
            End If

            dbSQL = "INSERT INTO ClienteFatturaR (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & NumFattura & ",'" & TextBox20.Text & "','" & TextBox19.Text & "','" & TextBox21.Text & "','" & TextBox24.Text & "','" & TextBox23.Text & "','" & TextBox17.Text & "','" & TextBox25.Text & "','" & TextBox27.Text & "','" & TextBox16.Text & "','" & TextBox18.Text & "','" & TextBox22.Text & "','" & Test & "')"
            cmd5 = New OleDbCommand(dbSQL, objConnection)
            da5 = cmd5.ExecuteScalar()

            ' Replacing each pair with one quote restores the text the user typed, even if it
            ' already contained pairs, because every original quote was doubled exactly once.
            ComboBox4.Text = ComboBox4.Text.Replace("''", "'")
            TextBox27.Text = TextBox27.Text.Replace("''", "'")
            TextBox25.Text = TextBox25.Text.Replace("''", "'")
            TextBox24.Text = TextBox24.Text.Replace("''", "'")
            TextBox23.Text = TextBox23.Text.Replace("''", "'")
            TextBox17.Text = TextBox17.Text.Replace("''", "'")
            TextBox16.Text = TextBox16.Text.Replace("''", "'")
            TextBox20.Text = TextBox20.Text.Replace("''", "'")
            TextBox19.Text = TextBox19.Text.Replace("''", "'")
            TextBox21.Text = TextBox21.Text.Replace("''", "'")
            TextBox22.Text = TextBox22.Text.Replace("''", "'")
            TextBox18.Text = TextBox18.Text.Replace("''", "'")

        End If


        ' One ContenutoFatturaR row per grid row. Cells map as follows: 3 Descrizione, 0 Un, 1
        ' Quantità, 4 PrezzoUni, 6 the rate, 7 Sconto, 2 CODICE and 9 Prez3.
        For I As Integer = 0 To (DataGridView1.RowCount - 1)
            Dim AA As String = DataGridView1.Rows(I).Cells(3).Value
            Dim BB As String = DataGridView1.Rows(I).Cells(0).Value
            Dim CC As String = DataGridView1.Rows(I).Cells(1).Value
            Dim DD As String = DataGridView1.Rows(I).Cells(2).Value
            Dim EE As String = DataGridView1.Rows(I).Cells(4).Value
            Dim FF As String = DataGridView1.Rows(I).Cells(9).Value
            Dim GG As String = DataGridView1.Rows(I).Cells(6).Value
            Dim HH As String = DataGridView1.Rows(I).Cells(7).Value
            AA = Replace(AA, "'", "''")
            ' The rate is stored as a fraction, so 22 becomes 0.22. It is written as quoted text
            ' whose decimal separator follows the current culture.
            Dim IVA As Double = DataGridView1.Rows(I).Cells(6).Value / 100
            BB = Replace(BB, "'", "''")
            CC = Replace(CC, "'", "''")
            DD = Replace(DD, "'", "''")
            EE = Replace(EE, "'", "''")
            FF = Replace(FF, "'", "''")
            HH = Replace(HH, "'", "''")
            dbSQL = "INSERT INTO ContenutoFatturaR (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & NumFattura & ",'" & AA & "','" & BB & "','" & CC & "','" & EE & "','" & (IVA) & "','" & HH & "','" & DD & "','" & FF & "')"
            cmd6 = New OleDbCommand(dbSQL, objConnection)
            da6 = cmd6.ExecuteScalar()
        Next


        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' The log entry records the operator's name from Principale.TextBox6, with hour and minute
        ' unpadded, for example 9:5.
        Dim Utente = My.Forms.Principale.TextBox6.Text
        Utente = Utente.Replace("'", "''")
        dbSQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Registrata la Fattura N°" & TextBox1.Text.Replace("'", "''") & " del " & TextBox2.Text.Replace("'", "''") & "','" & Utente & "');"
        cmd7 = New OleDbCommand(dbSQL, objConnection)
        da7 = cmd7.ExecuteScalar()
        ' The connection is closed while reader10 is still open; the reader is closed right after.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        reader10.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' Immediata is reset only on success, so after an error it keeps its value for the next
        ' attempt.
        Immediata = 0
AFTER_ERROR:
        Exit Sub

ErrorHandler:
        ' The reader and the connection are released before the message and the log entry, so the
        ' next call starts with a closed connection.
        If reader10 IsNot Nothing AndAlso Not reader10.IsClosed Then reader10.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & _
            " in Form " & Me.Name.ToString() & vbNewLine & _
            "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim errorfile As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            Dim errortext As String() = {DateTime.Now.Day.ToString, "/", DateTime.Now.Month.ToString, "/", DateTime.Now.Year.ToString, _
                                         " Ora:", DateTime.Now.Hour, ":", DateTime.Now.Minute, " - Error Number: ", Err.Number, " Line:", Err.Erl, " in Form ", Me.Name.ToString, " - Descrizione Tecnica: ", Err.Description, vbNewLine}
            File.AppendAllText(errorfile, String.Concat(errortext))
            Resume AFTER_ERROR
        Else
            Resume AFTER_ERROR
        End If
    End Sub
    Private Sub Button9_Click(sender As System.Object, e As System.EventArgs) Handles Button9.Click
        ' No error handler here: text that does not convert to a number raises an unhandled
        ' exception.
        Dim Perc2 As Double
        Dim Perc As Double
        Dim CostoTot As Double
        Dim QuantiFico As Double
        Dim PerTot As Double
        Dim IDIva As Integer
        Dim PrezzoUni As Double

        CostoTot = TextBox28.Text
        QuantiFico = TextBox31.Text
        PrezzoUni = TextBox29.Text
        ' TextBox28 is treated as a percentage of price times quantity and is replaced by the
        ' rounded amount. Example: price 10, quantity 3 and 50 in TextBox28 give 30 / 100 * 50 =
        ' 15.
        PerTot = Round(((PrezzoUni * QuantiFico) / 100) * CostoTot, 2, MidpointRounding.AwayFromZero)
        TextBox28.Text = PerTot
        ' IDIva takes whichever of the four configured rates equals ComboBox6's text. If none
        ' matches, it stays 0 and the check below uses the amount without VAT.
        Select Case Me.ComboBox6.Text
            Case My.Forms.Principale.IVA1.Text
                IDIva = My.Forms.Principale.IVA1.Text
            Case My.Forms.Principale.IVA2.Text
                IDIva = My.Forms.Principale.IVA2.Text
            Case My.Forms.Principale.IVA3.Text
                IDIva = My.Forms.Principale.IVA3.Text
            Case My.Forms.Principale.IVA4.Text
                IDIva = My.Forms.Principale.IVA4.Text
        End Select
        ' The VAT-inclusive amount is compared with price times quantity. Continuing the example
        ' with a rate of 22, 15 + 3.3 = 18.3 against 30.
        Perc = (TextBox28.Text * 1) + ((TextBox28.Text * 1) / 100) * IDIva
        Perc2 = (TextBox29.Text * 1) * (TextBox31.Text)
        ' The condition is true exactly when Perc is less than or equal to Perc2; 18.3 against 30
        ' enables both buttons.
        If Not (Perc > Perc2) Or Perc = Perc2 Then
            Button7.Enabled = True
            Button10.Enabled = True
        Else
            Button7.Enabled = False
            Button10.Enabled = False
        End If
        ' Disabling Button9 stops a second click from rescaling the amount TextBox28 already
        ' holds.
        Button9.Enabled = False

    End Sub

    Private Sub TextBox34_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox34.KeyPress

    End Sub

    Private Sub TextBox34_Leave(sender As Object, e As System.EventArgs) Handles TextBox34.Leave
        ' Only spaces are trimmed, so a box holding just spaces becomes "0", the value later
        ' stored as NumeroRBis.
        If Me.TextBox34.Text.TrimEnd(" "c) = "" Then
            Me.TextBox34.Text = "0"
        End If
    End Sub

    Private Sub TextBox34_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox34.TextChanged

    End Sub
End Class
