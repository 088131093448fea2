' Loads one delivery document, chosen by its number in ComboBox7 and year in ComboBox1, from an
' OLE DB database into the form: header fields, customer fields, line rows with per-rate and grand
' totals, and extra notes from Table02. The entry point is caricadatifattura, which calls
' riempifattura; that calls cancellafattura, then riempicampicliente and riempirighefattura. Every
' loader shares the form-level objConnection: it opens it if closed and closes it before
' returning, so after each nested call the caller has to check and reopen it. Each loader has its
' own On Error handler, so a failure inside a nested call is logged there and the caller carries
' on. The remaining handlers keep Button3, Button6 and the heading radio buttons in step with the
' customer fields.
Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Math
Imports Microsoft.Office.Interop
Imports IMAPI2
Partial Public Class DelDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads the whole document, then derives paging from the filled row grid and enables Button6
    ''' whatever the load produced.
    ''' </summary>
    Private Sub caricadatifattura()
        riempifattura()
        NumeroRighe = DataGridView1.RowCount
        ' Pages hold 20 rows and Int floors the result: 20 rows give Int(1 + 0.99) = 1, 21 rows
        ' give Int(1 + 1.04) = 2, and 0 rows give Int(0.99) = 0.
        NumPagine = Int(1 + (DataGridView1.RowCount / 20 - 0.01))
        Button6.Enabled = True
    End Sub
    ''' <summary>
    ''' Fills header fields, customer fields, rows and Table02 notes for the document whose Numero
    ''' and Anno match ComboBox7 and ComboBox1.
    ''' </summary>
    Private Sub riempifattura()
        On Error GoTo ErroreDaGestire
        ' Runs first so the grids and fields are reset before anything is read into them.
        cancellafattura()
Riordina:
        Dim cmd As OleDb.OleDbCommand
        Dim objDataReader As OleDb.OleDbDataReader
        Dim cmd1 As OleDb.OleDbCommand
        Dim objDataReader1 As OleDb.OleDbDataReader
        Dim cmd2 As OleDb.OleDbCommand
        Dim objDataReader2 As OleDb.OleDbDataReader
        Dim cmd3 As OleDb.OleDbCommand
        Dim objDataReader3 As OleDb.OleDbDataReader
        Dim objCommand As New OleDb.OleDbCommand
        ' Opening only when closed lets this run whether or not a caller left the connection open.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCommand.Connection = objConnection
        ComboBox1.Enabled = True

        '********  CARICA DATI INIZIALI  ********
        Dim strSQL As String = "SELECT Pagamento,ST,SIN,SIM,nota01 FROM DDT WHERE (Numero=? AND Anno=?)"
        cmd3 = New OleDb.OleDbCommand(strSQL, objConnection)
        cmd3.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmd3.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objDataReader3 = cmd3.ExecuteReader()
        ' Read's result is not checked, so when no DDT row matches, indexing column 0 raises an
        ' error that jumps to ErroreDaGestire.
        objDataReader3.Read()
        ComboBox4.Text = objDataReader3(0).ToString
        TextBox15.Text = objDataReader3(1).ToString
        TextBox16.Text = objDataReader3(2).ToString
        TextBox17.Text = objDataReader3(3).ToString
        ' TextBox23 gets nota01 here, but the Table02 block below overwrites it with CampoA2
        ' whenever a Table02 row exists for this document.
        TextBox23.Text = objDataReader3(4).ToString
        objDataReader3.Close()

        Dim a As Integer
        strSQL = "SELECT ID FROM DDT WHERE (Numero=? AND Anno=?)"
        cmd2 = New OleDb.OleDbCommand(strSQL, objConnection)
        cmd2.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmd2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objDataReader2 = cmd2.ExecuteReader()
        objDataReader2.Read()
        ' The DDT ID is the key for everything that follows: ClienteDDT.Fattura and
        ' ContenutoDDT.Fattura compare it as a number, while Table02.CampoA1 compares it as quoted
        ' text.
        a = objDataReader2(0)
        objDataReader2.Close()

        strSQL = "SELECT Giorno FROM DDT WHERE (Numero=? AND Anno=?)"
        cmd3 = New OleDb.OleDbCommand(strSQL, objConnection)
        cmd3.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmd3.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objDataReader3 = cmd3.ExecuteReader()
        objDataReader3.Read()
        ' GIORNO is form-level state, so the document day stays available to other methods of the
        ' form after this load.
        GIORNO = objDataReader3(0)
        objDataReader3.Close()

        Dim ClienteTrovato As Integer = 0
        ' Only the first customer row for the document is read.
        strSQL = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteDDT WHERE Fattura=" & a & ""
        cmd = New OleDb.OleDbCommand(strSQL, objConnection)
        objDataReader = cmd.ExecuteReader()
        objDataReader.Read()

        ' The built text must match the format of ComboBox8's items for the selection to land on
        ' an item. The three forms are "RagSociale (Cognome Nome)", "Cognome Nome" when there is
        ' no company name, or RagSociale alone.
        If objDataReader(0).ToString <> "" And objDataReader(1).ToString <> "" Then
            ' Setting SelectedItem to a listed item changes the selection, which raises
            ' ComboBox8_SelectedIndexChanged and runs riempidaticlienti during the load.
            ComboBox8.SelectedItem = objDataReader(0).ToString & " (" & objDataReader(1).ToString & " " & objDataReader(2).ToString & ")"
        ElseIf objDataReader(0).ToString = "" And objDataReader(1).ToString <> "" Then
            ComboBox8.SelectedItem = objDataReader(1).ToString & " " & objDataReader(2).ToString
        Else
            ComboBox8.SelectedItem = objDataReader(0).ToString
        End If

        ' The same customer query runs again on a second command, and its results are copied into
        ' the address text boxes below.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        strSQL = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteDDT WHERE Fattura=" & a & ""
        Dim cmd4 As New OleDb.OleDbCommand(strSQL, objConnection)

        Dim objDataReader4 As OleDb.OleDbDataReader
        objDataReader4 = cmd4.ExecuteReader()
        objDataReader4.Read()

        ' Reader indexes follow the SELECT list, not the text box numbers: for example index 6
        ' (Città) goes to TextBox3, and index 9 (Stato) goes to TextBox18.
        TextBox20.Text = objDataReader4(0).ToString
        TextBox19.Text = objDataReader4(1).ToString
        TextBox21.Text = objDataReader4(2).ToString
        TextBox3.Text = objDataReader4(6).ToString
        TextBox4.Text = objDataReader4(3).ToString
        TextBox5.Text = objDataReader4(4).ToString
        TextBox7.Text = objDataReader4(5).ToString
        TextBox18.Text = objDataReader4(9).ToString
        TextBox8.Text = objDataReader4(7).ToString
        TextBox9.Text = objDataReader4(8).ToString
        TextBox22.Text = objDataReader4(10).ToString
        objDataReader4.Close()

        ' The flag is set unconditionally once the reads above succeed, because any failure before
        ' this point has already jumped to the handler.
        ClienteTrovato = 1

        objDataReader.Close()

        If ClienteTrovato = 1 Then
            ' Refills the same text boxes and also sets the heading radio buttons from
            ' Intestazione. It closes the connection before it returns.
            riempicampicliente()
        End If
        ' Adds the line rows and totals, then closes the connection again. That is why the next
        ' statement reopens it before querying Table02.
        riempirighefattura()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        'NOTE AGGIUNTIVE
        Dim objDataReader5 As OleDb.OleDbDataReader
        Dim cmd5 As OleDb.OleDbCommand
        Dim nummieliberi As Integer
        ' Each Table02 block first counts matching rows and reads a field only when the count is
        ' above zero. Only the first matching row supplies the value.
        strSQL = "SELECT count(CampoA2) FROM Table02 WHERE CampoA1='" & a & "'"
        cmd5 = New OleDb.OleDbCommand(strSQL, objConnection)
        objDataReader5 = cmd5.ExecuteReader()
        objDataReader5.Read()
        nummieliberi = objDataReader5(0)
        objDataReader5.Close()
        If nummieliberi > 0 Then
            strSQL = "SELECT CampoA2 FROM Table02 WHERE CampoA1='" & a & "'"
            cmd = New OleDb.OleDbCommand(strSQL, objConnection)
            objDataReader = cmd.ExecuteReader()
            objDataReader.Read()
            ' A Table02 row takes precedence over nota01 from the DDT table for TextBox23.
            TextBox23.Text = objDataReader(0).ToString
            objDataReader.Close()
        End If

        'N.COMMESSA INT
        strSQL = "SELECT count(CampoA2) FROM Table02 WHERE CampoA1='" & a & "'"
        cmd1 = New OleDb.OleDbCommand(strSQL, objConnection)
        objDataReader1 = cmd1.ExecuteReader()
        objDataReader1.Read()
        Dim nummieliberi1 As Integer
        nummieliberi1 = objDataReader1(0)
        objDataReader1.Close()
        If nummieliberi1 > 0 Then
            strSQL = "SELECT CampoA3 FROM Table02 WHERE CampoA1='" & a & "'"
            cmd = New OleDb.OleDbCommand(strSQL, objConnection)
            objDataReader = cmd.ExecuteReader()
            objDataReader.Read()
            TextBox26.Text = objDataReader(0).ToString
            objDataReader.Close()
        End If

        'APPUNTAMENTO PRESSO
        strSQL = "SELECT count(CampoA2) FROM Table02 WHERE CampoA1='" & a & "'"
        cmd4 = New OleDb.OleDbCommand(strSQL, objConnection)
        objDataReader4 = cmd4.ExecuteReader()
        objDataReader4.Read()
        Dim nummieliberi4 As Integer
        nummieliberi4 = objDataReader4(0)
        objDataReader4.Close()
        If nummieliberi4 > 0 Then
            strSQL = "SELECT CampoA4 FROM Table02 WHERE CampoA1='" & a & "'"
            cmd3 = New OleDb.OleDbCommand(strSQL, objConnection)
            objDataReader3 = cmd3.ExecuteReader()
            objDataReader3.Read()
            TextBox25.Text = objDataReader3(0).ToString
            objDataReader3.Close()
        End If

        'CONTATTO
        strSQL = "SELECT count(CampoA2) FROM Table02 WHERE CampoA1='" & a & "'"
        Dim cmd5a As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQL, objConnection)
        Dim objDataReader5a As OleDb.OleDbDataReader = cmd5a.ExecuteReader()
        objDataReader5a.Read()
        Dim nummieliberi5 As Integer
        nummieliberi5 = objDataReader5a(0)
        objDataReader5a.Close()
        If nummieliberi5 > 0 Then
            strSQL = "SELECT CampoA5 FROM Table02 WHERE CampoA1='" & a & "'"
            Dim cmd6a As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQL, objConnection)
            Dim objDataReader6a As OleDb.OleDbDataReader = cmd6a.ExecuteReader()
            objDataReader6a.Read()
            TextBox24.Text = objDataReader6a(0).ToString
            objDataReader6a.Close()
        End If

        'DATA01 non stampata su foglio word
        strSQL = "SELECT count(CampoA2) FROM Table02 WHERE CampoA1='" & a & "'"
        Dim cmd7 As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQL, objConnection)
        Dim objDataReader7 As OleDb.OleDbDataReader = cmd7.ExecuteReader()
        objDataReader7.Read()
        Dim nummieliberi7 As Integer
        nummieliberi7 = objDataReader7(0)
        objDataReader7.Close()
        If nummieliberi7 > 0 Then
            strSQL = "SELECT Data01 FROM Table02 WHERE CampoA1='" & a & "'"
            Dim cmd8 As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQL, objConnection)
            Dim objDataReader8 As OleDb.OleDbDataReader = cmd8.ExecuteReader()
            objDataReader8.Read()
            Dim Data01 As String = objDataReader8(0).ToString
            Dim DataLetta As Date

            ' A stored text that does not parse as a date, including an empty one, puts today's
            ' date in the picker instead of failing.
            If DateTime.TryParse(Data01, DataLetta) Then
                DataLetta = CDate(Data01)
            Else
                DataLetta = Date.Today
            End If
            DateTimePicker1.Value = DataLetta
            objDataReader8.Close()
        End If

        ' The connection is closed on success here, or in the handler on failure, so this method
        ' never leaves it open.
        If (objConnection.State = ConnectionState.Open) Then
            objConnection.Close()
        End If
        Exit Sub

' Each error appends one line to Error.log beside the executable as day/month/year, hour:minute,
' error number, Erl, form name and description. The connection is closed here, which also
' closes any reader left open.
ErroreDaGestire:
        If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbCrLf)

        Exit Sub
    End Sub
    ''' <summary>
    ''' Reads the document's ContenutoDDT rows into DataGridView1 and accumulates per-rate subtotals
    ''' in DataGridView2 and document totals in DataGridView3.
    ''' </summary>
    Private Sub riempirighefattura()
        On Error GoTo ErroreDaGestire

Ricalcolatutto:
        Dim cmd1 As OleDb.OleDbCommand
        Dim objDataReader1 As OleDb.OleDbDataReader
        Dim objCommand As New OleDb.OleDbCommand
        ' It runs after riempicampicliente has closed the shared connection, so it must open the
        ' connection itself.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCommand.Connection = objConnection

        Dim RigheDaScrivere As Integer

        Dim strSQL As String = "SELECT ID FROM DDT WHERE (Numero=? AND Anno=?)"
        Dim cmd0 As New OleDb.OleDbCommand(strSQL, objConnection)
        cmd0.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmd0.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim objDataReader0 As OleDb.OleDbDataReader = cmd0.ExecuteReader()
        objDataReader0.Read()
        Dim ID_DOC As Integer = objDataReader0(0)
        objDataReader0.Close()

        ' The count sets how many grid rows are added and how many times the reader below is
        ' advanced. Both queries use the same filter, so they stay in step.
        strSQL = "SELECT count(*) FROM ContenutoDDT WHERE Fattura=" & ID_DOC & ""
        cmd1 = New OleDb.OleDbCommand(strSQL, objConnection)

        objDataReader1 = cmd1.ExecuteReader()
        objDataReader1.Read()
        RigheDaScrivere = objDataReader1(0)
        objDataReader1.Close()
        Dim s As String
        Dim y As Double
        Dim IvaRiga As Object

        Dim Aliq, IVA As Double
        If RigheDaScrivere > 0 Then
            ' Rows are appended, so the row indexes 0..n-1 used below assume DataGridView1 was
            ' empty. DataGridView2 gets one row per rate bucket (0 exempt, 1 = 4, 2 = 10, 3 = 20)
            ' and DataGridView3 gets one totals row.
            DataGridView1.Rows.Add(RigheDaScrivere)
            DataGridView2.Rows.Add(4)
            DataGridView3.Rows.Add(1)
            s = "SELECT * FROM ContenutoDDT WHERE Fattura=" & ID_DOC & ""

            Dim objCommand1 As OleDb.OleDbCommand
            Dim objDataReader2 As OleDb.OleDbDataReader
            Dim n1 As Integer
            objCommand1 = New OleDb.OleDbCommand(s, objConnection)
            objDataReader2 = objCommand1.ExecuteReader()

            For n1 = 0 To RigheDaScrivere - 1

                objDataReader2.Read()

                ' Columns come from SELECT * by position: 4 is the multiplier in cell 1, 5 the
                ' unit price in cell 4, 6 the rate as a fraction, and 7 the discount amount in
                ' cell 7. Cell 5 holds multiplier times price.
                DataGridView1.Rows(n1).Cells(0).Value = objDataReader2(3).ToString
                DataGridView1.Rows(n1).Cells(1).Value = objDataReader2(4).ToString
                DataGridView1.Rows(n1).Cells(2).Value = objDataReader2(8).ToString
                DataGridView1.Rows(n1).Cells(3).Value = objDataReader2(2).ToString
                y = CDbl(objDataReader2(5).ToString)
                DataGridView1.Rows(n1).Cells(4).Value = Round(y, 2, MidpointRounding.AwayFromZero)
                y = CDbl(objDataReader2(4) * objDataReader2(5))
                DataGridView1.Rows(n1).Cells(5).Value = Round(y, 2, MidpointRounding.AwayFromZero)
                ' A stored rate of 0 is shown as the text "Esente". Any other rate is stored as a
                ' fraction and shown as a percentage, so 0.1 becomes 10.
                If objDataReader2(6) = 0 Then
                    DataGridView1.Rows(n1).Cells(6).Value = "Esente"
                Else
                    DataGridView1.Rows(n1).Cells(6).Value = objDataReader2(6) * 100
                End If

                DataGridView1.Rows(n1).Cells(7).Value = objDataReader2(7)
                y = CDbl(((objDataReader2(4) * objDataReader2(5)) - objDataReader2(7)) + (((objDataReader2(4) * objDataReader2(5)) - objDataReader2(7)) * objDataReader2(6)))
                ' Any nonzero discount, including one between 0 and 1 (e.g. 0.50), takes this
                ' branch. The Else branch handles lines with no discount.
                If CDbl(DataGridView1.Rows(n1).Cells(7).Value) <> 0 Then

                    Dim prezzo, Sconto1 As Double
                    Dim prezzoScontato, pezziomaggio, Aliquota, prezzoIvato As Double
                    prezzo = CDbl(DataGridView1.Rows(n1).Cells(4).Value)
                    Sconto1 = CDbl(DataGridView1.Rows(n1).Cells(7).Value)
                    pezziomaggio = CDbl(DataGridView1.Rows(n1).Cells(1).Value)
                    Dim TipoAliquota As Object = DataGridView1.Rows(n1).Cells(6).Value
                    ' TipoAliquota is an Object, so these equality tests are late-bound numeric
                    ' comparisons against the percentage written into cell 6.
                    If TipoAliquota.ToString = "Esente" Then
                        Aliquota = 0
                    ElseIf TipoAliquota = 4 Then
                        Aliquota = 4
                    ElseIf TipoAliquota = 10 Then
                        Aliquota = 10
                    ElseIf TipoAliquota = 20 Then
                        Aliquota = 20
                    End If

                    ' With price 10, multiplier 2, discount 1 and rate 10: prezzoScontato = 19,
                    ' IvaRiga = 1.9, and prezzoIvato = (10 + (10 - 0.5) * 0.1) * 2 - 1 = 20.9.
                    prezzoScontato = Round((prezzo * pezziomaggio) - Sconto1, 2, MidpointRounding.AwayFromZero)
                    IvaRiga = Round((prezzoScontato * Aliquota) / 100, 2, MidpointRounding.AwayFromZero)
                    prezzoIvato = Round((prezzo + (((prezzo - (Sconto1 / pezziomaggio))) * Aliquota / 100)) * pezziomaggio - Sconto1, 2, MidpointRounding.AwayFromZero)

                    DataGridView1.Rows(n1).Cells(8).Value = prezzoIvato
                Else

                    ' The rate is matched as text here, so the percentage in cell 6 must print
                    ' exactly as "4", "10" or "20" to set Aliq. Aliq is declared outside the loop,
                    ' so text that matches no case keeps the value from the previous line.
                    Select Case DataGridView1.Rows(n1).Cells(6).Value.ToString
                        Case ("Esente")
                            Aliq = 0
                        Case ("4")
                            Aliq = 4
                        Case ("10")
                            Aliq = 10
                        Case ("20")
                            Aliq = 20
                    End Select

                    ' With price 10, rate 10, discount 0 and quantity 2: Round(10 + 1 - 0) =
                    ' 11, times 2 = 22.
                    DataGridView1.Rows(n1).Cells(8).Value = Math.Round(DataGridView1.Rows(n1).Cells(4).Value + (DataGridView1.Rows(n1).Cells(4).Value * (Aliq / 100)) - DataGridView1.Rows(n1).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(n1).Cells(1).Value

                End If

                ' NRIVA is reset for every line, so a rate text that matches no case falls into
                ' bucket 0 together with the exempt lines.
                Dim NRIVA As Integer = 0

                Select Case DataGridView1.Rows(n1).Cells(6).Value.ToString
                    Case ("Esente")
                        NRIVA = 0
                        IVA = 0
                    Case ("4")
                        NRIVA = 1
                        IVA = 4
                    Case ("10")
                        NRIVA = 2
                        IVA = 10
                    Case ("20")
                        NRIVA = 3
                        IVA = 20
                End Select

                ' Per bucket, cell 0 sums the net amounts, cell 2 the discounts and cell 3 the
                ' gross amounts. A cell that starts empty holds Nothing, which VB arithmetic
                ' treats as zero on the first addition.
                DataGridView2.Rows(NRIVA).Cells(0).Value = (DataGridView2.Rows(NRIVA).Cells(0).Value + DataGridView1.Rows(n1).Cells(5).Value) * 1

                DataGridView2.Rows(NRIVA).Cells(2).Value = DataGridView2.Rows(NRIVA).Cells(2).Value + (DataGridView1.Rows(n1).Cells(7).Value * 1)

                DataGridView2.Rows(NRIVA).Cells(3).Value = (DataGridView2.Rows(NRIVA).Cells(3).Value + DataGridView1.Rows(n1).Cells(8).Value) * 1

                'TOTALE DEL DOCUMENTO
                DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(n1).Cells(7).Value * 1)
                ' Cell 1 accumulates every line's gross amount across all rates, just as cell 0
                ' above accumulates every discount.
                DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(n1).Cells(8).Value * 1)

            Next
            ' The reader is closed only after the loop, because each iteration advances it by
            ' exactly one row.
            objDataReader2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub

' Logs and reports the same way as riempifattura's handler. The caller's own handler is not
' reached, so riempifattura continues after this method returns.
ErroreDaGestire:
        If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbCrLf)
        Exit Sub
    End Sub


    ''' <summary>
    ''' Copies the document's first ClienteDDT row into the customer text boxes and picks the
    ''' heading radio button from its Intestazione value.
    ''' </summary>
    Private Sub riempicampicliente()
        On Error GoTo ErroreDaGestire

        Dim cmd1 As OleDb.OleDbCommand
        Dim objDataReader1 As OleDb.OleDbDataReader
        Dim objCommand As New OleDb.OleDbCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCommand.Connection = objConnection

        Dim objDataReader As OleDb.OleDbDataReader
        Dim cmd As OleDb.OleDbCommand

        Dim strSQL As String = "SELECT ID FROM DDT WHERE (Numero=? AND Anno=?)"

        cmd1 = New OleDb.OleDbCommand(strSQL, objConnection)
        cmd1.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmd1.Parameters.AddWithValue("@Anno", ComboBox1.Text)

        objDataReader1 = cmd1.ExecuteReader()
        objDataReader1.Read()
        Dim ID_DOC As Integer = objDataReader1(0)
        objDataReader1.Close()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        strSQL = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteDDT WHERE Fattura=" & ID_DOC & ""
        cmd = New OleDb.OleDbCommand(strSQL, objConnection)

        objDataReader = cmd.ExecuteReader()
        objDataReader.Read()

        TextBox20.Text = objDataReader(0).ToString
        TextBox19.Text = objDataReader(1).ToString
        TextBox21.Text = objDataReader(2).ToString
        TextBox3.Text = objDataReader(6).ToString
        TextBox4.Text = objDataReader(3).ToString
        TextBox5.Text = objDataReader(4).ToString
        TextBox7.Text = objDataReader(5).ToString
        TextBox18.Text = objDataReader(9).ToString
        TextBox8.Text = objDataReader(7).ToString
        TextBox9.Text = objDataReader(8).ToString
        TextBox22.Text = objDataReader(10).ToString
        ' This runs after the text boxes are filled, so the stored Intestazione overrides any
        ' default that controlloradiobutton chose from the TextChanged events. "R" selects
        ' RadioButton1, and anything else, including empty, selects RadioButton2.
        If objDataReader(11).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If

        objDataReader.Close()

        If (objConnection.State = ConnectionState.Open) Then
            objConnection.Close()
        End If
        Exit Sub

ErroreDaGestire:
        If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbCrLf)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Runs when the user picks a customer and also when the loader sets SelectedItem. Button6
    ''' needs at least one grid row and a non-empty ComboBox4, which the loader fills from the
    ''' document's Pagamento.
    ''' </summary>
    Private Sub ComboBox8_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox8.SelectedIndexChanged

        riempidaticlienti()
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Button3 follows whether any customer text is present, whether it was typed or selected.
    ''' </summary>
    Private Sub ComboBox8_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox8.TextChanged

        If ComboBox8.Text <> "" Then
            Button3.Enabled = True
        Else
            Button3.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Only TextBox20 and TextBox19 trigger the check. A change to TextBox21 alone does not
    ''' re-evaluate the radio buttons.
    ''' </summary>
    Private Sub TextBox20_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox20.TextChanged
        controlloradiobutton()
    End Sub

    Private Sub TextBox19_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox19.TextChanged
        controlloradiobutton()
    End Sub

    ''' <summary>
    ''' The heading choice is shown only when company name, surname and name are all filled;
    ''' otherwise it is hidden and a radio button is forced.
    ''' </summary>
    Private Sub controlloradiobutton()
        If TextBox20.Text <> "" And (TextBox19.Text <> "" And TextBox21.Text <> "") Then
            PictureBox3.Visible = True
            Label29.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
        ElseIf TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then
            PictureBox3.Visible = False
            Label29.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton1.Checked = True
        Else
            ' With no company name the choice is hidden and RadioButton2 is forced, which is the
            ' non-"R" heading in riempicampicliente.
            PictureBox3.Visible = False
            Label29.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton2.Checked = True
        End If
    End Sub

End Class
