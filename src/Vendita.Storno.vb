' Reverses a sale line selected in DataGridView1 and handles the picker for Merce rows that share
' a code on the Vendita form. movimento2 drives the reversal in this order: it writes a CARICO row
' to Movimenti for the storno warehouse, optionally calls CALCOLASTATICOSTORNO to add the quantity
' back to Table20, deletes the matching StatCli row found through RicavaIDM, logs to Operazioni,
' and finally drops the grid row. Every query uses the form's shared objConnection, which each
' step opens and closes itself, except RicavaIDM, which expects it already open.
' RiempiIdentificativi lists matching Merce rows in DataGridView2. Choosing one, or getting
' exactly one, puts its MultiBC into TextBox22, whose change handler then calls
' RiempiCampiDaMerce4 and calcolagiacenza.
Imports System.Data
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.Globalization.CultureInfo
Imports System.Net.Mail
Imports Microsoft
Imports System.IO

Partial Public Class Vendita
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only the value 1 is tested here. With 1, movimento2 also adds the reversed quantity back
    ''' into Table20 through CALCOLASTATICOSTORNO.
    ''' </summary>
    Dim controlloDUE_ZERO As Integer

    ''' <summary>
    ''' These three boxes work together in TextBox20_TextChanged: TextBox21 receives TextBox20 minus
    ''' TextBox16.
    ''' </summary>
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox

    Private Sub movimento2()
        ' Any runtime error jumps to Canceled, which skips the remaining database steps and the
        ' removal of the grid row.
        On Error GoTo Canceled
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim oleDatareader As OleDb.OleDbDataReader
        Dim olecmd As OleDb.OleDbCommand

        Dim IDtempMERCE As Integer = 0
        ' Grid columns used by the storno are 0 (Merce ID), 1 (description), 2 (quantity), 9
        ' (MultiBC) and 10 (barcode). CurrentRow must be set before this runs.
        IDtempMERCE = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value

        Dim IDStatCli As Integer
        Dim numero As Integer


        Dim strSQL As String = "SELECT ID FROM Magazzino"
        Dim olecmd2 As New OleDb.OleDbCommand(strSQL, objConnection)
        Dim olereader As OleDb.OleDbDataReader = olecmd2.ExecuteReader()
        olereader.Read()
        numero = olereader(0)
        olereader.Close()

        'Facciamo lo storno sulla stessa merce dove è stata fatta la vendita
        numero = ComboBoxMagazzinoStornoID.Text

        'inserisco anche la data scelta in magazzino uno
        Dim DataM1 As Date = Date.Today.Date.Day & "/" & Date.Today.Date.Month & "/" & Date.Today.Date.Year

        ' Magazzino1 and Magazzino2 both get the storno warehouse. The quantity is bound as the
        ' only positional parameter, so the value from grid column 2 goes straight in. The
        ' day/month/year string above is parsed to a Date under the current culture and is turned
        ' back into text when concatenated here.
        strSQL = "INSERT INTO Movimenti (Merce,Data,Tipologia,Quantita,Magazzino1,Magazzino2) VALUES (" & IDtempMERCE & ",'" & DataM1 & "','CARICO',?," & numero & "," & numero & ")"
        olecmd = New OleDb.OleDbCommand(strSQL, objConnection)
        olecmd.Parameters.AddWithValue("?", DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value)
        Dim oleDT As OleDb.OleDbDataAdapter
        oleDT = olecmd.ExecuteScalar()

        ' The connection is closed first because CALCOLASTATICOSTORNO opens and closes it on its
        ' own. It is reopened below for the StatCli lookup.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        'se lo storno è 2.0.0, ricalcolo il giancente e il costo statico 
        If controlloDUE_ZERO = 1 Then
            CALCOLASTATICOSTORNO()
        End If

        ' CLIENTE is indexed by the ComboBox3 position. With no customer chosen (none in the
        ' register) the sale has no customer statistic, and IDCLI 0 matches none below.
        Dim IDCLI As Integer = 0
        If ComboBox3.SelectedIndex >= 0 Then IDCLI = CLIENTE(ComboBox3.SelectedIndex)

        'controllo se mancava lo storico dati del cliente lo ri-inserisco
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' MAX(ID) picks the most recent matching statistic. When several identical sales exist,
        ' only that one is removed. With no match the result is NULL, IDStatCli stays 0 and the
        ' DELETE below removes nothing.
        strSQL = "SELECT MAX(ID) FROM StatCli WHERE Descrizione=? AND "
        strSQL &= "Qta=? AND IDCliente=" & IDCLI & " AND "
        strSQL &= "CodBar=? AND "
        'controllo che l'ultimo inserimento nelle statistiche (la vendita da stornare) corrisponda a merce, cliente, quantità
        strSQL &= "IDMerce=" & RicavaIDM(DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(10).Value, DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value)
        olecmd = New OleDb.OleDbCommand(strSQL, objConnection)
        ' OleDb parameters are positional. These three calls must stay in the order Descrizione,
        ' Qta, CodBar to match the ? marks in the query text.
        olecmd.Parameters.AddWithValue("?", Convert.ToString(DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value))
        olecmd.Parameters.AddWithValue("?", DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value)
        olecmd.Parameters.AddWithValue("?", Convert.ToString(DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(10).Value))
        oleDatareader = olecmd.ExecuteReader()
        oleDatareader.Read()
        If Not IsDBNull(oleDatareader(0)) Then IDStatCli = oleDatareader(0)
        oleDatareader.Close()

        strSQL = "DELETE * FROM StatCli WHERE ID=" & IDStatCli
        Dim Ricicla As OleDb.OleDbCommand
        Ricicla = New OleDb.OleDbCommand(strSQL, objConnection)
        Dim oleDT2 As OleDb.OleDbDataAdapter
        oleDT2 = Ricicla.ExecuteScalar()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' The user recorded in the log comes from TextBox6 on the Principale form.
        Dim checklog As String = My.Forms.Principale.TextBox6.Text
        'raddoppio gli apici
        checklog = checklog.Replace("'", "''")

        ' Hour and minute are concatenated without padding, so 9:05 is stored as "9:5". Every text
        ' taken from the grid or the form has its quotes doubled because it is embedded in a SQL
        ' literal.
        strSQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Movimento STORNO merce: " & Convert.ToString(DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value).Replace("'", "''") & "  Q.tà " & Convert.ToString(DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value).Replace("'", "''") & "  Data " & DataM1 & " Magazzino: " & ComboBox1.Text.Replace("'", "''") & " Dipendente: " & TextBox2.Text.Replace("'", "''") & " " & TextBox3.Text.Replace("'", "''") & "','" & checklog & "')"
        Dim olecmd3 As New OleDb.OleDbCommand(strSQL, objConnection)
        Dim olereader3 As OleDb.OleDbDataAdapter
        olereader3 = olecmd3.ExecuteScalar()

        'chiudo la connessione
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' The sale line leaves the grid only after every database step has succeeded. On an error,
        ' control jumps past this, so the row stays for another try.
        DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)

Canceled:
        ' On success, execution falls through into Canceled with Err.Number 0, and nothing is
        ' shown. On failure, a message box appears and a dated line with the error number and
        ' description is appended to Error.log in the startup folder (AppendAllText creates the
        ' file if it is missing).
        If Not Err.Number = 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            Dim path As String = Application.StartupPath & "\Error.log"
            Dim errmsg As String = Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine
            File.AppendAllText(path, errmsg)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Returns the Merce ID whose CODBAR and MultiBC equal CB and MB, both compared as text.
    ''' Several matches yield the first row read. No match leaves the reader without a row, and
    ''' reading column 0 then raises an error, which movimento2 reports through its handler.
    ''' </summary>
    Public Function RicavaIDM(ByVal CB, ByVal MB)

        Dim strSQL As String = "SELECT ID FROM Merce WHERE CODBAR=? AND MultiBC=?"
        Dim olecmd As New OleDb.OleDbCommand(strSQL, objConnection)
        olecmd.Parameters.AddWithValue("?", Convert.ToString(CB))
        olecmd.Parameters.AddWithValue("?", Convert.ToString(MB))
        Dim oleDataReader As OleDb.OleDbDataReader
        oleDataReader = olecmd.ExecuteReader()
        oleDataReader.Read()
        Dim IDM As Integer = oleDataReader(0)
        oleDataReader.Close()
        Return IDM
    End Function
    ''' <summary>
    ''' Adds the reversed quantity back to the Table20 row for the same item and storno warehouse,
    ''' creating the row if none exists. No On Error is active here, so a failing query propagates
    ''' to the caller's handler in movimento2.
    ''' </summary>
    Private Sub CALCOLASTATICOSTORNO()
        'ROUTINE che ricalcola il costo statico di magazzino
        Dim CodInterno As String
        Dim Campo1 As String
        Dim Campo2 As String
        Dim Campo3 As String
        Dim Campo4 As String
        Dim Campo5 As String
        Dim Campo6 As String
        Dim Campo7 As String
        Dim Campo8 As String
        Dim Campo9 As String
        Dim Campo10 As String
        Dim note1 As String
        Dim Note2 As String
        Dim Note3 As String
        Dim Note4 As String
        Dim codbar As String
        Dim Fornitore As String

        Dim olecommand2 As OleDb.OleDbCommand
        Dim oleDataReader2 As OleDb.OleDbDataReader
        Dim strSQL2 As String

        'apro la connessione e verifico se la merce scelta è in inventario e perciò se già esiste
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim IDmerce As Integer

        IDmerce = DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value

        ' The quantity stays a string and is bound as a parameter, leaving the conversion for
        ' CampoN1+? to the provider.
        Dim OldQTA As String = DataGridView1.Item(2, DataGridView1.CurrentRow.Index).Value
        Dim ComboBox As Integer

        ' The storno warehouse ID comes from the combo text. Text that is not numeric raises a
        ' conversion error here.
        ComboBox = ComboBoxMagazzinoStornoID.Text

        'APRO l'ARTICOLO SCELTO PER RICAVARE TUTTI I DATI DI MAGAZZINO PER L'INVENTARIO
        strSQL2 = "SELECT CODBAR,CODINT,MultiBC,Campo1,Campo2,Campo3,Campo4,Campo5,Campo6,Campo7,Campo8,Campo9,Campo10,FornitoreNome,Nota1,Nota2,Nota3,Nota4 FROM Merce WHERE ID=" & IDmerce
        olecommand2 = New OleDb.OleDbCommand(strSQL2, objConnection)
        oleDataReader2 = olecommand2.ExecuteReader()
        oleDataReader2.Read()

        ' Quotes are doubled in every Merce value because they are concatenated into SQL literals
        ' in the Table20 queries below.
        codbar = oleDataReader2(0).ToString.Replace("'", "''")

        CodInterno = oleDataReader2(1).ToString.Replace("'", "''")
        Dim MultiBC As String = oleDataReader2(2).ToString.Replace("'", "''")

        Campo1 = oleDataReader2(3).ToString.Replace("'", "''")
        Campo2 = oleDataReader2(4).ToString.Replace("'", "''")
        Campo3 = oleDataReader2(5).ToString.Replace("'", "''")
        Campo4 = oleDataReader2(6).ToString.Replace("'", "''")
        Campo5 = oleDataReader2(7).ToString.Replace("'", "''")

        Campo6 = oleDataReader2(8).ToString.Replace("'", "''")
        Campo7 = oleDataReader2(9).ToString.Replace("'", "''")
        Campo8 = oleDataReader2(10).ToString.Replace("'", "''")
        Campo9 = oleDataReader2(11).ToString.Replace("'", "''")
        Campo10 = oleDataReader2(12).ToString.Replace("'", "''")

        Fornitore = oleDataReader2(13).ToString.Replace("'", "''")

        note1 = oleDataReader2(14).ToString.Replace("'", "''")
        Note2 = oleDataReader2(15).ToString.Replace("'", "''")
        Note3 = oleDataReader2(16).ToString.Replace("'", "''")
        Note4 = oleDataReader2(17).ToString.Replace("'", "''")

        oleDataReader2.Close()

        ' The first lookup matches on barcode (CampoA1), MultiBC and warehouse (CampoN2).
        Dim strSQL3 As String = "SELECT Count(*) FROM Table20 WHERE CampoA1='" & codbar & "' AND MultiBC='" & MultiBC & "' AND CampoN2=" & ComboBox & ""
        Dim olecommand3 As New OleDb.OleDbCommand(strSQL3, objConnection)
        Dim oleDataReader3 As OleDb.OleDbDataReader
        Dim NumeroRecord3 As Integer

        oleDataReader3 = olecommand3.ExecuteReader()
        oleDataReader3.Read()
        NumeroRecord3 = oleDataReader3(0)
        oleDataReader3.Close()

        ' Example: with 3 reversed and a matching row holding CampoN1 = 10, the row becomes 13. If
        ' several rows match, each one receives the addition.
        If NumeroRecord3 > 0 Then
            strSQL3 = "UPDATE Table20 SET CampoN1=CampoN1+? WHERE CampoA1='" & codbar & "' AND MultiBC='" & MultiBC & "' AND CampoN2=" & ComboBox & ""
            Dim olecommand31 As New OleDb.OleDbCommand(strSQL3, objConnection)
            olecommand31.Parameters.AddWithValue("?", OldQTA)
            Dim oledataAdapter31 As OleDb.OleDbDataAdapter
            oledataAdapter31 = olecommand31.ExecuteScalar()
        Else
            ' The fallback matches on the internal code (CampoA2), again restricted to MultiBC and
            ' warehouse.
            strSQL3 = "SELECT Count(*) FROM Table20 WHERE CampoA2='" & CodInterno & "' AND MultiBC='" & MultiBC & "' AND CampoN2=" & ComboBox & ""
            Dim olecommand32 As New OleDb.OleDbCommand(strSQL3, objConnection)
            Dim oleDataReader32 As OleDb.OleDbDataReader
            Dim NumeroRecord32 As Integer

            oleDataReader32 = olecommand32.ExecuteReader()
            oleDataReader32.Read()
            NumeroRecord32 = oleDataReader32(0)
            oleDataReader32.Close()
            If NumeroRecord32 > 0 Then
                strSQL3 = "UPDATE Table20 SET CampoN1=CampoN1+? WHERE CampoA2='" & CodInterno & "' AND MultiBC='" & MultiBC & "' AND CampoN2=" & ComboBox & ""
                Dim olecommand34 As New OleDb.OleDbCommand(strSQL3, objConnection)
                olecommand34.Parameters.AddWithValue("?", OldQTA)
                Dim oledataAdapter34 As OleDb.OleDbDataAdapter
                oledataAdapter34 = olecommand34.ExecuteScalar()
            Else
                'inserisco un nuovo record su magazzino
                'CampoN2 (MAGAZZINO), CampoN1 (Quantità)
                strSQL3 = "INSERT INTO Table20 (CODICE,CampoA1,CampoA2,CampoA3,CampoA4,CampoA5,CampoA6,"
                strSQL3 += "CampoA7,CampoA8,CampoA9,CampoA10,CampoA11,"
                strSQL3 += "CampoV1,CampoV2,"
                strSQL3 += "Note1,Note2,Note3,Note4,CampoN1,CampoN2,MultiBC) VALUES ("

                ' Mapping: CODICE gets the Merce ID as text, CampoA3 to CampoA10 get Campo1, 3, 4,
                ' 5, 6, 8, 9 and 10, and CampoA11 gets the supplier. Campo2 and Campo7 go to
                ' CampoV1 and CampoV2 instead.
                strSQL3 += "'" & IDmerce & "','" & codbar & "','" & CodInterno & "','" & Campo1 & "','" & Campo3 & "','" & Campo4 & "','" & Campo5 & "',"

                strSQL3 += "'" & Campo6 & "','" & Campo8 & "','" & Campo9 & "','" & Campo10 & "','" & Fornitore & "',"

                strSQL3 += "'" & Campo2 & "','" & Campo7 & "',"

                ' The new row starts with CampoN1 equal to the reversed quantity and CampoN2 equal
                ' to the storno warehouse.
                strSQL3 += "'" & note1 & "','" & Note2 & "','" & Note3 & "','" & Note4 & "',?," & ComboBox & ",'" & MultiBC & "'"

                strSQL3 += ")"

                Dim olecmd32Canc As New OleDb.OleDbCommand(strSQL3, objConnection)
                olecmd32Canc.Parameters.AddWithValue("?", OldQTA)
                Dim oleDataAdap32Canc As OleDb.OleDbDataAdapter
                oleDataAdap32Canc = olecmd32Canc.ExecuteScalar()
            End If
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If Not Err.Number = 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            Dim path As String = Application.StartupPath & "\Error.log"
            Dim errmsg As String = System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine
            File.AppendAllText(path, errmsg)
        End If
    End Sub

    ''' <summary>
    ''' Only TextBox20 is checked for being numeric. TextBox16 is converted as well, so it must also
    ''' hold a number.
    ''' </summary>
    Private Sub TextBox20_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox20.TextChanged
        If IsNumeric(TextBox20.Text) Then
            Dim risultato1 As Double
            ' Dividing by 100 and then multiplying by 100 leaves the plain difference rounded to
            ' two decimals. For example, 12.5 minus 10 gives 2.5.
            risultato1 = Math.Round(((TextBox20.Text * 1) - (TextBox16.Text * 1)) / 100 * 100, 2)
            TextBox21.Text = risultato1
        End If
    End Sub

    ''' <summary>
    ''' Shows a help message about telling apart products that share one barcode by their
    ''' 'Identificativo' value.
    ''' </summary>
    Private Sub Button29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button29.Click
        MsgBox("Questa Opzione serve per quei prodotti che, pur avendo lo stesso codice a barre, differiscono per formato, colore o altro." & vbNewLine & "Sarà possibile identificarli tramite il valore assegnato al campo 'Identificativo'.", MsgBoxStyle.MsgBoxHelp)
    End Sub

    Private Sub TextBox22_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox22.TextChanged
        ' provabottone runs on every change, including when the box is cleared. The item fields
        ' and stock are recalculated only for non-empty text.
        provabottone()
        If TextBox22.Text <> "" Then
            RiempiCampiDaMerce4()
            calcolagiacenza()
        End If
    End Sub

    Private Sub DataGridView2_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DataGridView2.CellClick
        If DataGridView2.ColumnCount > 0 Then
            ' Column 2 holds the MultiBC value. Assigning it to TextBox22 fires
            ' TextBox22_TextChanged, which loads the chosen variant.
            TextBox22.Text = DataGridView2.Item(2, DataGridView2.CurrentRow.Index).Value
        End If
    End Sub
    Private Sub DataGridView2_CellContentClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DataGridView2.CellContentClick

    End Sub

    ''' <summary>
    ''' Panel6 is shown exactly while CheckBox3 is ticked.
    ''' </summary>
    Private Sub CheckBox3_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBox3.CheckedChanged
        If CheckBox3.Checked = False Then
            Panel6.Visible = False
        Else
            Panel6.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Fills DataGridView2 with numero Merce rows that match the barcode (RadioButton1) or the
    ''' internal code. numero must not exceed the matching rows: reading past the last one leaves no
    ''' current row, and reading column 0 then raises an error. With 0, the grid stays empty.
    ''' </summary>
    Private Sub RiempiIdentificativi(ByVal numero As Integer)
        DataGridView2.Rows.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim strSQL As String = ""
        Dim valore As String = ""
        If RadioButton1.Checked = True Then
            strSQL = "SELECT ID,MultiBC,CODBAR FROM Merce WHERE CODBAR=?"
            valore = TextBox1.Text
        Else
            strSQL = "SELECT ID,MultiBC,CODBAR FROM Merce WHERE CODINT=?"
            valore = TextBox2.Text
        End If

        Dim olecmd As New OleDb.OleDbCommand(strSQL, objConnection)
        olecmd.Parameters.AddWithValue("?", valore)
        Dim oleDR As OleDb.OleDbDataReader
        oleDR = olecmd.ExecuteReader()
        Dim r As Integer
        ' Row r exists because the grid was cleared above and one row is added per pass. Columns
        ' are filled as ID, CODBAR, MultiBC, which differs from the query's column order.
        For r = 0 To numero - 1
            oleDR.Read()
            DataGridView2.Rows.Add(1)
            DataGridView2.Item(0, r).Value = oleDR(0).ToString
            DataGridView2.Item(1, r).Value = oleDR(2).ToString
            DataGridView2.Item(2, r).Value = oleDR(1).ToString
        Next

        oleDR.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' When exactly one row is listed, its MultiBC is selected automatically, so the user does
        ' not have to click it.
        If DataGridView2.RowCount = 1 Then
            TextBox22.Text = DataGridView2.Item(2, 0).Value
        End If
    End Sub


End Class
