' For each row of DataGridView1, emettifatturaNORMALE inserts an invoice into Fatture and reads
' back its ID. That ID is then the foreign key for the supplier header, VAT rates, customer data
' and every ContenutoFattura line. The lines come from a fixed heading row, item rows in
' DataGridView2 (code from DataGridView3, per-line SC/MG amounts from DataGridView16), one
' optional total SC/MG row from DataGridView6, and pension-fund rows from DataGridView5. The other
' grids are matched to the invoice by their column 1 equalling column 1 of DataGridView1. The
' shared objConnection is opened on demand, closed after each invoice, and closed again in
' Finally.
Imports System.Data.OleDb

Partial Public Class FatturePA12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One row per invoice to emit: column 1 is the key matched in the other grids, 3 goes into the
    ''' log text, 4 is the date string, 5 the number and 6 the numbering suffix.
    ''' </summary>
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView6 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView5 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView16 As System.Windows.Forms.DataGridView
    Friend WithEvents TextBox34 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox26 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox25 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Text values are embedded in SQL with single quotes doubled, except the VAT rates and Table01
    ''' values, which use positional OLE DB parameters.
    ''' </summary>
    Private Sub emettifatturaNORMALE()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim num, anno As Integer
        Dim num1 As String
        ' Try has no Catch, so any exception ends the whole loop and propagates after Finally
        ' closes the connection. No transaction wraps the inserts, so rows already written stay in
        ' the database.
        Try
        For i As Integer = 0 To DataGridView1.RowCount - 1
            ' Needed from the second invoice on, because the connection is closed at the end of
            ' every iteration.
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            ' Implicit conversion of the cell to Integer, so a non-numeric number cell throws
            ' here.
            num = DataGridView1.Item(5, i).Value
            num1 = DataGridView1.Item(1, i).Value
            ' Day, month and year are cut at fixed positions of a "YYYY-MM-DD…" text: characters
            ' 0–3 are the year, 5–6 the month and 8–9 the day.
            Dim giorno As Integer = DataGridView1.Item(4, i).Value.ToString.Substring(8, 2)
            Dim mese As Integer = DataGridView1.Item(4, i).Value.ToString.Substring(5, 2)
            anno = DataGridView1.Item(4, i).Value.ToString.Substring(0, 4)
            Dim sql As String
            sql = "INSERT INTO Fatture (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione) VALUES"
            ' Pagamento and ARTIVA are empty and ST, SIN, SIM are zero. The & "" turns a Nothing
            ' cell into an empty numbering.
            sql = sql & " (" & num & "," & giorno & "," & mese & "," & anno & ",'',0,0,0,'','" & (DataGridView1.Item(6, i).Value & "").Replace("'", "''") & "')"
            Dim cmd As New OleDbCommand(sql, objConnection)
            Dim miorisultatoins As OleDbDataAdapter = cmd.ExecuteScalar()
            Dim numerazione As String = ""
            ' A suffix "A" in column 6 yields "/A", which is appended to the number in the heading
            ' description. A blank suffix adds nothing.
            If DataGridView1.Item(6, i).Value.ToString.Trim(" ") <> "" Then
                numerazione = "/" & DataGridView1.Item(6, i).Value
            End If
            'INTESTAZIONE
            'FORNITORE
            Dim nome As String = TextBox13.Text.Replace("'", "''") 'ok
            Dim via As String = TextBox23.Text.Replace("'", "''") 'ok
            Dim n As String = TextBox34.Text.Replace("'", "''") 'ok
            Dim cap As String = TextBox25.Text.Replace("'", "''") 'ok
            Dim citta As String = TextBox26.Text.Replace("'", "''") 'ok
            Dim stato As String = ComboBox3.Text.Replace("'", "''") 'ok
            Dim piva As String = TextBox11.Text.Replace("'", "''") 'ok
            Dim cf As String = TextBox12.Text.Replace("'", "''") 'ok
            Dim logo As String = "" 'ok
            ' Stored in the Reg column of IntestazioneFattura.
            Dim scorporariva As String = ""
            'CLIENTE
            sql = "SELECT ID FROM Fatture WHERE Numero=" & num & " AND Anno=" & anno & " AND Numerazione='" & (DataGridView1.Item(6, i).Value & "").Replace("'", "''") & "'"
            Dim cmd3 As New OleDbCommand(sql, objConnection)
            Dim mioreader3 As OleDbDataReader = cmd3.ExecuteReader
            mioreader3.Read()
            Dim IDFattura As Integer = mioreader3(0)
            mioreader3.Close()
            'FORNITORE
            sql = "INSERT INTO IntestazioneFattura (Fattura,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (" & IDFattura & ",'" & nome & "','" & via & "','" & n & "','" & cap & "','" & citta & "','" & stato & "','" & piva & "','" & cf & "','" & scorporariva & "','" & logo & "')"
            Dim cmd1 As New OleDbCommand(sql, objConnection)
            Dim miorisultatoins1 As OleDbDataAdapter = cmd1.ExecuteScalar()
            'ALIQUOTE
            sql = "INSERT INTO IvaFatture (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & IDFattura & ",?,?,?,?)"
            Dim cmd2 As New OleDbCommand(sql, objConnection)
            cmd2.Parameters.AddWithValue("?", Double.Parse(Principale.IVA1.Text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture))
            cmd2.Parameters.AddWithValue("?", Double.Parse(Principale.IVA2.Text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture))
            cmd2.Parameters.AddWithValue("?", Double.Parse(Principale.IVA3.Text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture))
            cmd2.Parameters.AddWithValue("?", Double.Parse(Principale.IVA4.Text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture))
            Dim miorisultatoins2 As OleDbDataAdapter = cmd2.ExecuteScalar()
            Dim rag As Object = ""
            ' Stored in Intestazione: "R" when RadioButton1 is checked, otherwise "CN".
            If RadioButton1.Checked = True Then
                rag = "R"
            Else
                rag = "CN"
            End If
            sql = "INSERT INTO ClienteFattura (Fattura,RagSociale,Cognome,"
            sql = sql & "Nome,Via,N,CAP,"
            sql = sql & "Città,Piva,CF,"
            sql = sql & "Stato,Provincia,Intestazione) VALUES "
            sql = sql & "(" & IDFattura & ",'" & TextBox54.Text.Replace("'", "''") & "','" & TextBox52.Text.Replace("'", "''") & "',"
            sql = sql & "'" & TextBox53.Text.Replace("'", "''") & "','" & TextBox63.Text.Replace("'", "''") & "','" & TextBox62.Text.Replace("'", "''") & "','" & TextBox61.Text.Replace("'", "''") & "'"
            sql = sql & ",'" & TextBox60.Text.Replace("'", "''") & "','" & TextBox56.Text.Replace("'", "''") & "','" & TextBox55.Text.Replace("'", "''") & "'"
            sql = sql & ",'" & ComboBox8.Text.Replace("'", "''") & "','" & TextBox59.Text.Replace("'", "''") & "','" & rag & "')"
            Dim cmd6 As New OleDbCommand(sql, objConnection)
            Dim miorisultatoins5 As OleDbDataAdapter = cmd6.ExecuteScalar()
            'CONTENUTO FATTURA
            Dim sconto As Double = 0
            ' With num 12 and numerazione "/A", the text reads "Fattura Elettronica N°12/A Anno:"
            ' followed by the year. It is written as a descriptive heading line with zero quantity
            ' and prices.
            Dim descrizione As String = "Fattura Elettronica N°" & num & numerazione.Replace("'", "''") & " Anno:" & anno & ""
            Dim un As String = ""
            Dim quantita As String = "0"
            Dim codice As String = ""
            Dim prez1 As String = "0"
            Dim prez2 As String = "0"
            Dim prez3 As String = "0"
            Dim prez As String = "0"
            ' Columns are filled by position: prez1 goes to PrezzoUni, sconto to AliquotaIVA, prez
            ' to Sconto, codice to CODICE and prez2 to Prez3. The same mapping repeats in every
            ' ContenutoFattura insert below.
            sql = "INSERT INTO ContenutoFattura (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & IDFattura & ","
            sql = sql & "'" & descrizione & "','" & un & "','" & quantita & "','" & prez1 & "','" & sconto & "','" & prez & "','" & codice & "','" & prez2 & "')"
            Dim cmd8 As New OleDbCommand(sql, objConnection)
            Dim miorisultatoins7 As OleDbDataAdapter = cmd8.ExecuteScalar()
            'CORPO FATTURA
            For j As Integer = 0 To DataGridView2.RowCount - 1
                If DataGridView2.Item(1, j).Value = num1 Then
                    descrizione = DataGridView2.Item(5, j).Value.ToString().Replace("'", "''")
                    un = DataGridView2.Item(7, j).Value.ToString().Replace("'", "''")
                    ' Dots become commas, so these numeric fields are stored as comma-decimal
                    ' text.
                    quantita = DataGridView2.Item(6, j).Value.ToString().Replace("'", "''").Replace(".", ",")
                    prez1 = DataGridView2.Item(10, j).Value.ToString().Replace("'", "''").Replace(".", ",")
                    prez2 = DataGridView2.Item(10, j).Value.ToString().Replace("'", "''").Replace(".", ",")
                    ' The string is converted implicitly with the current culture before dividing.
                    ' Under a comma-decimal culture, "22" gives 0.22 and "22.5" gives 0.225.
                    sconto = DataGridView2.Item(12, j).Value.ToString().Replace("'", "''").Replace(".", ",") / 100
                    'cod
                    For i97 As Integer = 0 To DataGridView3.RowCount - 1
                        If DataGridView3.Item(1, i97).Value = DataGridView2.Item(1, j).Value And DataGridView3.Item(2, i97).Value = DataGridView2.Item(3, j).Value Then
                            codice = DataGridView3.Item(4, i97).Value.ToString().Replace("'", "''")
                            Exit For
                        End If
                    Next
                    'SPESE
                    Dim speseFattura As Double = 0
                    ' Per-line adjustments: SC rows subtract their column 5 amount, MG rows add
                    ' it, and any other type is ignored. For example, SC 5 plus MG 1.875 gives
                    ' -3.125.
                    For i96 As Integer = 0 To DataGridView16.RowCount - 1
                        If DataGridView16.Item(1, i96).Value = DataGridView2.Item(1, j).Value And DataGridView16.Item(2, i96).Value = DataGridView2.Item(3, j).Value Then
                            Select Case DataGridView16.Item(3, i96).Value
                                Case "SC"
                                    speseFattura = speseFattura - DataGridView16.Item(5, i96).Value.ToString().Replace(".", ",")
                                Case "MG"
                                    speseFattura = speseFattura + DataGridView16.Item(5, i96).Value.ToString().Replace(".", ",")
                            End Select
                        End If
                    Next
                    ' Rounds half away from zero, so -3.125 becomes -3.13. The text uses the
                    ' current culture's separator.
                    prez = Math.Round(speseFattura, 2, MidpointRounding.AwayFromZero).ToString
                    sql = "INSERT INTO ContenutoFattura (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & IDFattura & ","
                    sql = sql & "'" & descrizione & "','" & un & "','" & quantita & "','" & prez1 & "','" & sconto & "','" & prez & "','" & codice & "','" & prez2 & "')"
                    Dim cmd88 As New OleDbCommand(sql, objConnection)
                    Dim miorisultatoins777 As OleDbDataAdapter = cmd88.ExecuteScalar()
                End If
            Next
            'SPESE
            Dim c As Integer = 0
            ' prez22 adds up all matching rows, and prez1 holds their rounded total.
            Dim prez22 As Double = 0
            For g9 As Integer = 0 To DataGridView6.RowCount - 1
                ' Every matching row sets c, even one whose type is neither SC nor MG. prez1 is
                ' recomputed after each row, so it ends as the rounded running total.
                If DataGridView6.Item(1, g9).Value = num1 Then
                    Select Case DataGridView6.Item(2, g9).Value
                        Case "SC"
                            prez22 = prez22 - DataGridView6.Item(4, g9).Value.ToString().Replace(".", ",")
                        Case "MG"
                            prez22 = prez22 + DataGridView6.Item(4, g9).Value.ToString().Replace(".", ",")
                    End Select
                    c = 1
                    prez1 = Math.Round(prez22, 2, MidpointRounding.AwayFromZero).ToString.Replace(".", ",")
                End If
            Next
            ' At most one summary line is written, with quantity 1 and unit "n". Its PrezzoUni and
            ' Prez3 both equal the rounded total.
            If c = 1 Then
                prez = "0"
                descrizione = "Sconto/Maggiorazione Totale"
                un = "n"
                quantita = "1"
                codice = ""
                prez2 = prez1
                sconto = 0
                sql = "INSERT INTO ContenutoFattura (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & IDFattura & ","
                sql = sql & "'" & descrizione & "','" & un & "','" & quantita & "','" & prez1 & "','" & sconto & "','" & prez & "','" & codice & "','" & prez2 & "')"
                Dim cmd887 As New OleDbCommand(sql, objConnection)
                Dim miorisultatoins777 As OleDbDataAdapter = cmd887.ExecuteScalar()
            End If
            'CASSA
            For cs As Integer = 0 To DataGridView5.RowCount - 1
                ' One "Cassa Previd." line per matching row. Column 2 is the label, column 3 the
                ' amount and column 4 a percentage divided by 100.
                If DataGridView5.Item(1, cs).Value = num1 Then
                    prez = "0"
                    codice = ""
                    descrizione = "Cassa Previd. - " & DataGridView5.Item(2, cs).Value.ToString().Replace("'", "''")
                    un = "n"
                    quantita = "1"
                    prez1 = DataGridView5.Item(3, cs).Value.ToString().Replace("'", "''").Replace(".", ",")
                    prez2 = DataGridView5.Item(3, cs).Value.ToString().Replace("'", "''").Replace(".", ",")
                    sconto = DataGridView5.Item(4, cs).Value.ToString().Replace("'", "''").Replace(".", ",") / 100
                    sql = "INSERT INTO ContenutoFattura (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & IDFattura & ","
                    sql = sql & "'" & descrizione & "','" & un & "','" & quantita & "','" & prez1 & "','" & sconto & "','" & prez & "','" & codice & "','" & prez2 & "')"
                    Dim cmd889 As New OleDbCommand(sql, objConnection)
                    Dim miorisultatoins778 As OleDbDataAdapter = cmd889.ExecuteScalar()
                End If
            Next
            ' num already came from column 5, so the number is concatenated with itself: 12 gives
            ' "1212".
            Dim num11 As String = num & DataGridView1.Item(5, i).Value
            ' Both values are sent as text parameters, in the order of the ? placeholders.
            sql = "INSERT INTO Table01 (CampoA1,CampoA2) VALUES (?,?)"
            Dim cmd22 As New OleDbCommand(sql, objConnection)
            cmd22.Parameters.AddWithValue("?", IDFattura.ToString())
            cmd22.Parameters.AddWithValue("?", num11)
            Dim miorisultatoins22 As OleDbDataAdapter = cmd22.ExecuteScalar()
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            Dim utente As String = Principale.TextBox6.Text
            utente = utente.Replace("'", "''")
            ' Now.Date is embedded as text in the current culture. Hour and minute are not
            ' zero-padded, so 9:05 is written as "9:5".
            sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','" & "Emessa la Fattura Elettronica N°" & num & " del " & (DataGridView1.Item(3, i).Value & "").Replace("'", "''") & "','" & utente & "');"
            Dim cmd4 As New OleDbCommand(sql, objConnection)
            Dim miorisultatoins4 As OleDbDataAdapter = cmd4.ExecuteScalar()
            ' Closing here forces the reopen at the top of the next iteration.
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        Next
        Finally
        ' Runs on both normal completion and exceptions, so the connection never stays open after
        ' the method.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        End Try
    End Sub

End Class
