' Records a sale as a stock movement and computes how much of the current item is in stock in the
' selected warehouse. movimento finds the item and warehouse IDs and writes a SCARICO row to
' Movimenti. It can then sync online, writes an Operazioni log row and finally calls
' assegnaVENDITADip. calcolagiacenza first lists in ComboBox4 the warehouses that hold the item,
' then adds up the dated movements into TextBox14. Both methods open the shared objConnection when
' it is closed, close it when they finish, and append any failure to Error.log.
Imports System.Data.OleDb
Partial Public Class Vendita
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Connection flags from the last ConnessioneInternet call, tested with the mask 3 in
    ''' movimento.
    ''' </summary>
    Dim StatoInternet As Integer
    Dim Connessione As Boolean
    ''' <summary>
    ''' The online sync runs only when this is not empty.
    ''' </summary>
    Dim IDRete As String
    ''' <summary>
    ''' Set to 1 only while ComboBox1_SelectedIndexChanged_1 runs, so that calcolagiacenza skips
    ''' rebuilding the warehouse list.
    ''' </summary>
    Dim SelezioneMagazzinoManuale As Integer
    ''' <summary>
    ''' Read at ComboBox1.SelectedIndex, so its entries must stay in the same order as ComboBox1's
    ''' items.
    ''' </summary>
    Dim MAGAZZINO() As Integer
    ''' <summary>
    ''' When this is 1, movimento checks the connection and syncs after writing the movement.
    ''' </summary>
    Dim ModuloROL As Integer

    Friend WithEvents Button3 As System.Windows.Forms.Button

    ''' <summary>
    ''' Saves the sale as a SCARICO row dated by DateTimePicker1, then writes the Operazioni log
    ''' entry. Any failure jumps to Errore, which shows a message and logs the error.
    ''' </summary>
    Private Sub movimento()
        ' Normal completion also runs through the Errore block, where Err.Number 0 skips the
        ' report.
        On Error GoTo Errore
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        ' Quotes are doubled in the boxes themselves so the SQL below can concatenate them, and
        ' they are undone after the insert. Until then the form shows doubled quotes.
        TextBox1.Text = TextBox1.Text.Replace("'", "''")
        TextBox2.Text = TextBox2.Text.Replace("'", "''")
        TextBox3.Text = TextBox3.Text.Replace("'", "''")
        TextBox4.Text = TextBox4.Text.Replace("'", "''")
        TextBox5.Text = TextBox5.Text.Replace("'", "''")
        TextBox6.Text = TextBox6.Text.Replace("'", "''")
        TextBox7.Text = TextBox7.Text.Replace("'", "''")
        TextBox8.Text = TextBox8.Text.Replace("'", "''")
        TextBox9.Text = TextBox9.Text.Replace("'", "''")
        TextBox10.Text = TextBox10.Text.Replace("'", "''")
        TextBox11.Text = TextBox11.Text.Replace("'", "''")
        TextBox12.Text = TextBox12.Text.Replace("'", "''")
        TextBox13.Text = TextBox13.Text.Replace("'", "''")
        ComboBox1.Text = ComboBox1.Text.Replace("'", "''")

        Dim conta1 As OleDbCommand
        Dim conta2 As OleDbCommand
        Dim conta3 As OleDbCommand
        Dim dataadapter3 As OleDbDataAdapter

        Dim DataReader As OleDbDataReader
        Dim DataReader1 As OleDbDataReader

        Dim mercolina As Integer
        Dim nmagazzino As Integer

        Dim sql As String
        ' TextBox22 holds the MultiBC value and is escaped here because it is not in the list
        ' above. CODINT<>'' stops an empty internal code from matching every item that has no
        ' internal code.
        sql = "SELECT ID FROM Merce WHERE (CODBAR='" & TextBox1.Text & "' AND MultiBC='" & TextBox22.Text.Replace("'", "''") & "') OR (CODINT='" & TextBox2.Text & "' AND CODINT<>'' AND MultiBC='" & TextBox22.Text.Replace("'", "''") & "')"
        conta2 = New OleDbCommand(sql, objConnection)
        DataReader = conta2.ExecuteReader
        ' With no matching row Read returns False and Item(0) throws, so the method jumps to
        ' Errore before anything is inserted.
        DataReader.Read()
        mercolina = DataReader.Item(0)
        DataReader.Close()


        sql = "SELECT ID FROM Magazzino WHERE Nome='" & ComboBox1.Text & "'"
        conta3 = New OleDbCommand(sql, objConnection)
        DataReader1 = conta3.ExecuteReader
        DataReader1.Read()
        nmagazzino = DataReader1.Item(0)
        DataReader1.Close()

        ' This value is overwritten straight away by the picker date, and .Date drops the time so
        ' only the day is stored.
        Dim datas As DateTime = (Date.Today)
        datas = datas.Date


        datas = DateTimePicker1.Value
        datas = datas.Date

        ' Magazzino1 and Magazzino2 both get the same warehouse, so calcolagiacenza, which filters
        ' SCARICO rows on Magazzino2, counts this sale against it.
        sql = "INSERT INTO Movimenti (Merce,Data,Tipologia,Quantita,Magazzino1,Magazzino2) VALUES ('" & mercolina & "','" & datas & "','SCARICO','" & TextBox13.Text & "','" & nmagazzino & "','" & nmagazzino & "')"

        conta1 = New OleDbCommand(sql, objConnection)
        dataadapter3 = conta1.ExecuteScalar

        ' The connection is closed before the online step and reopened below for the log insert.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        ' Restores the single quotes doubled at the start.
        TextBox1.Text = TextBox1.Text.Replace("''", "'")
        TextBox2.Text = TextBox2.Text.Replace("''", "'")
        TextBox3.Text = TextBox3.Text.Replace("''", "'")
        TextBox4.Text = TextBox4.Text.Replace("''", "'")
        TextBox5.Text = TextBox5.Text.Replace("''", "'")
        TextBox6.Text = TextBox6.Text.Replace("''", "'")
        TextBox7.Text = TextBox7.Text.Replace("''", "'")
        TextBox8.Text = TextBox8.Text.Replace("''", "'")
        TextBox9.Text = TextBox9.Text.Replace("''", "'")
        TextBox10.Text = TextBox10.Text.Replace("''", "'")
        TextBox11.Text = TextBox11.Text.Replace("''", "'")
        TextBox12.Text = TextBox12.Text.Replace("''", "'")
        TextBox13.Text = TextBox13.Text.Replace("''", "'")
        ComboBox1.Text = ComboBox1.Text.Replace("''", "'")

        If ModuloROL = 1 Then
            Call ConnessioneInternet()
            ' The mask 3 keeps the WinINet modem (1) and LAN (2) flags, so the sync needs one of
            ' those routes.
            If Connessione = True And (StatoInternet And 3) <> 0 Then
                If Not IDRete = "" Then
                    Call sincronizza()
                End If

            Else
                MsgBox("Nessuna connessione Internet!" & vbCr & "La merce sarà caricata solamente in locale.", MsgBoxStyle.Critical)
                ' Closing the form does not end this method, so the log entry and the employee
                ' assignment below still run.
                Me.Close()
            End If
        End If

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim moperatore As String
        moperatore = Principale.TextBox6.Text
        moperatore = moperatore.Replace("'", "''")

        ' Only the two boxes concatenated into the log text are escaped again. The combo box texts
        ' are escaped inline.
        TextBox1.Text = TextBox1.Text.Replace("'", "''")
        TextBox13.Text = TextBox13.Text.Replace("'", "''")

        Dim Operazione As OleDbCommand
        Dim DataAdapter1 As OleDbDataAdapter
        ' Ora is Hour:Minute without zero padding, so 9:05 is stored as "9:5". Data uses the
        ' current date, while the text quotes the picker date.
        sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Movimento VENDITA merce: " & TextBox1.Text & "  Q.tà " & TextBox13.Text & "  Data " & DateTimePicker1.Value & " Magazzino: " & ComboBox1.Text.Replace("'", "''") & " Dipendente: " & ComboBox2.Text.Replace("'", "''") & "','" & moperatore & "')"
        Operazione = New OleDbCommand(sql, objConnection)
        DataAdapter1 = Operazione.ExecuteScalar


        TextBox1.Text = TextBox1.Text.Replace("''", "'")
        TextBox13.Text = TextBox13.Text.Replace("''", "'")
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        ' As the comment in Vendi says: the 2.0 check and the sale to the employee (StatDip).
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' controlloDUE_ZERO becomes 1 only when exactly one row has CODICE '2.0'. It becomes 0 for
        ' none or several, and it is set just before assegnaVENDITADip runs.
        If New OleDbCommand("SELECT count(*) FROM Table19 WHERE CODICE='2.0'", objConnection).ExecuteScalar = 1 Then controlloDUE_ZERO = 1 Else controlloDUE_ZERO = 0
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        assegnaVENDITADip()

Errore:
        ' Err.Erl is the line-number value that Visual Basic reports for the failing line. Each
        ' report adds one line to Error.log in the program folder, with the date as
        ' day/month/year.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf _
                & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim writer As String
            writer = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(writer, _
             System.DateTime.Now.Day.ToString & "/" & _
             System.DateTime.Now.Month.ToString & "/" & _
             System.DateTime.Now.Year.ToString & _
             " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & _
             " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf _
             )
        Else

        End If

    End Sub

    Private Sub ConnessioneInternet()
        Dim strStatoInternet As Integer
        ' strStatoInternet receives the flag bits, and the Boolean result says whether any
        ' connection exists.
        Connessione = InternetGetConnectedState(strStatoInternet, 0)
        StatoInternet = strStatoInternet
        Exit Sub
    End Sub
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call provabottone()
    End Sub


    ''' <summary>
    ''' Each keystroke in the quantity box runs provabottone again.
    ''' </summary>
    Private Sub TextBox13_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox13.TextChanged
        Call provabottone()
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' The button caption chooses which barcode printing form opens. Any other caption does
        ' nothing.
        If Button3.Text = "Stampa EAN-13" Then
            With CodBarCreator
                .MdiParent = Principale
                .Show()
            End With
        End If
        If Button3.Text = "Stampa UPC" Then
            With CodBarCreatorUPC
                .MdiParent = Principale
                .Show()
            End With
        End If
    End Sub


    Private Sub ComboBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        ' Every keystroke is discarded, so the warehouse changes only by picking from the list.
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The flag makes the nested calcolagiacenza keep ComboBox4 as it is. That also stops it from
    ''' setting ComboBox1.SelectedItem again and re-entering this handler.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged_1(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        SelezioneMagazzinoManuale = 1
        Call provabottone()
        Call calcolagiacenza()
        If CheckBox2.Checked Then
            ' Puts the cursor back in the barcode box so the next item can be scanned at once.
            TextBox1.Focus()
        End If
        SelezioneMagazzinoManuale = 0
    End Sub

    ''' <summary>
    ''' Shows in TextBox14 the stock of the item for the warehouse selected in ComboBox1, up to the
    ''' picker date. When both code boxes are empty it only clears TextBox14.
    ''' </summary>
    Private Sub calcolagiacenza()
        On Error GoTo Errore
        TextBox14.Text = ""
        If Not TextBox1.Text = "" Or Not TextBox2.Text = "" Then
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()

            ' This branch runs only when calcolagiacenza was not started by a manual warehouse
            ' pick.
            If SelezioneMagazzinoManuale = 0 Then
                ComboBox4.Items.Clear()
                ComboBox4.Visible = False

                Dim cd As OleDbCommand
                Dim datard As OleDbDataReader


                Dim sql As String
                Dim c As OleDbCommand
                Dim dr As OleDbDataReader
                Dim nmagazzino As Integer
                Dim iD() As Integer
                Dim nolodedefault As String

                sql = "SELECT count(*) FROM Magazzino"
                c = New OleDbCommand(sql, objConnection)
                dr = c.ExecuteReader
                dr.Read()
                nmagazzino = dr.Item(0)
                dr.Close()
                If nmagazzino > 0 Then
                    Dim k As Integer
                    Dim z As Integer
                    Dim stockmagazzino As Integer
                    k = 0
                    ' ReDim with upper bound nmagazzino gives one more slot than there are
                    ' warehouses.
                    ReDim iD(nmagazzino)
                    nolodedefault = ""

                    sql = "SELECT * FROM Magazzino"
                    c = New OleDbCommand(sql, objConnection)
                    dr = c.ExecuteReader
                    ' The loop reads as many rows as the earlier count returned, using column 0 as
                    ' the warehouse ID and column 1 as its name.
                    For z = 0 To nmagazzino - 1
                        dr.Read()
                        ' A warehouse counts as holding the item when TABLE20 has a row for this
                        ' barcode and warehouse with CampoN1 above zero. Only the barcode is
                        ' checked, not the internal code.
                        sql = "SELECT count(*) FROM TABLE20 WHERE CampoA1='" & TextBox1.Text.Replace("'", "''") & "' AND CampoN2=" & dr.Item(0) & " AND CampoN1>0"
                        cd = New OleDbCommand(sql, objConnection)
                        datard = cd.ExecuteReader
                        datard.Read()
                        stockmagazzino = datard.Item(0)
                        datard.Close()
                        If stockmagazzino > 0 Then
                            iD(z) = dr.Item(0)
                            k = k + 1
                            ' The first warehouse found with stock becomes the one selected by
                            ' default.
                            If k = 1 Then
                                nolodedefault = dr.Item(1)
                            End If
                            ComboBox4.Items.Add(dr.Item(1))
                        Else
                            iD(z) = 0
                        End If
                    Next z
                    dr.Close()
                    If k = 0 Then
                        Label28.Text = "Presenza in " & k & " magazzini."
                        ComboBox4.Visible = False
                    ElseIf k = 1 Then
                        ' With exactly one warehouse holding the item, it is selected directly.
                        ' Selecting it fires ComboBox1_SelectedIndexChanged_1, which runs this
                        ' method again with the flag set.
                        ComboBox1.SelectedItem = nolodedefault
                        Label28.Text = "Presenza in " & k & " magazzini."
                        ComboBox4.Visible = False
                    Else
                        Label28.Text = "Presenza in " & k & " magazzini."
                        ComboBox4.Visible = True
                        ' Selecting in ComboBox4 copies the choice into ComboBox1 through
                        ' ComboBox4_SelectedIndexChanged.
                        ComboBox4.SelectedItem = nolodedefault
                    End If
                End If
            End If

            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            Dim datas As DateTime = (Date.Today)
            Dim datacurva As String = datas.Month & "/" & datas.Day & "/" & datas.Year
            ' Built as month/day/year because Access date literals between # signs are read in
            ' that order. For example, 5 March 2024 becomes #3/5/2024#.
            datacurva = DateTimePicker1.Value.Month & "/" & DateTimePicker1.Value.Day & "/" & DateTimePicker1.Value.Year


            Dim conta1dare As String = "SELECT count(*) FROM Merce WHERE (CODBAR='" & TextBox1.Text.Replace("'", "''") & "' AND MultiBC='" & TextBox22.Text.Replace("'", "''") & "') or (CODINT='" & TextBox2.Text.Replace("'", "''") & "' AND MultiBC='" & TextBox22.Text.Replace("'", "''") & "')"
            Dim conta1 As OleDbCommand = New OleDbCommand(conta1dare, objConnection)
            Dim DataReader As OleDbDataReader
            DataReader = conta1.ExecuteReader
            DataReader.Read()
            Dim mercol1 As Integer
            mercol1 = DataReader.Item(0)
            DataReader.Close()

            ' An unknown code shows 0 and leaves TextBox13 in whatever state it was.
            If mercol1 < 1 Then
                TextBox14.Text = "0"
            Else

                TextBox13.Enabled = True
                ''conta quantita' in carico-merce
                Dim conta2dare As String = "SELECT ID FROM Merce WHERE (CODBAR='" & TextBox1.Text.Replace("'", "''") & "' AND MultiBC='" & TextBox22.Text.Replace("'", "''") & "') or (CODINT='" & TextBox2.Text.Replace("'", "''") & "' AND MultiBC='" & TextBox22.Text.Replace("'", "''") & "')"
                Dim conta2 As OleDbCommand = New OleDbCommand(conta2dare, objConnection)
                Dim DataReader2 As OleDbDataReader
                DataReader2 = conta2.ExecuteReader
                DataReader2.Read()
                Dim mercol2 As Object
                ' When several rows match, only the first returned ID is used.
                mercol2 = DataReader2.Item(0)
                DataReader2.Close()

                ' A SelectedIndex of -1 makes MAGAZZINO throw, which jumps to Errore.
                Dim conta3dare As String = "SELECT count(*) FROM Movimenti WHERE Merce=" & mercol2 & " and DAta<=#" & datacurva & "# and Tipologia='CARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                Dim conta3 As OleDbCommand = New OleDbCommand(conta3dare, objConnection)
                Dim DataReader3 As OleDbDataReader
                DataReader3 = conta3.ExecuteReader
                DataReader3.Read()
                Dim movimentoC As Integer
                movimentoC = DataReader3.Item(0)
                DataReader3.Close()
                Dim a1 As Double
                a1 = 0
                ' SUM over no rows returns Null, and assigning that to a Double would fail.
                ' Counting first keeps a1 at 0 when there are no loads.
                If movimentoC > 0 Then
                    Dim conta31dare As String = "SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & mercol2 & " and DAta<=#" & datacurva & "# and Tipologia='CARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                    Dim conta31 As OleDbCommand = New OleDbCommand(conta31dare, objConnection)
                    Dim DataReader31 As OleDbDataReader
                    DataReader31 = conta31.ExecuteReader
                    DataReader31.Read()
                    a1 = DataReader31.Item(0)
                    DataReader31.Close()
                End If

                Dim conta31dareS As String = "SELECT count(*) FROM Movimenti WHERE Merce=" & mercol2 & " and DAta<=#" & datacurva & "# and Tipologia='SCARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                Dim conta31S As OleDbCommand = New OleDbCommand(conta31dareS, objConnection)
                Dim DataReader31S As OleDbDataReader
                DataReader31S = conta31S.ExecuteReader
                DataReader31S.Read()
                ' SCARICO rows are matched on Magazzino2, the column movimento fills with the
                ' selling warehouse.
                movimentoC = DataReader31S.Item(0)
                DataReader31S.Close()
                Dim b1 As Double
                b1 = 0
                If movimentoC > 0 Then
                    Dim conta311dare As String = "SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & mercol2 & " and DAta<=#" & datacurva & "# and Tipologia='SCARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                    Dim conta311 As OleDbCommand = New OleDbCommand(conta311dare, objConnection)
                    Dim DataReader311 As OleDbDataReader
                    DataReader311 = conta311.ExecuteReader
                    DataReader311.Read()
                    b1 = DataReader311.Item(0)
                    DataReader311.Close()
                End If

                Dim conta32dare As String = "SELECT count(*) FROM Movimenti WHERE Merce=" & mercol2 & " and DAta<=#" & datacurva & "# and Tipologia='SPOSTAMENTO' and Magazzino1=" & MAGAZZINO(ComboBox1.SelectedIndex)
                Dim conta32 As OleDbCommand = New OleDbCommand(conta32dare, objConnection)
                Dim DataReader32 As OleDbDataReader
                DataReader32 = conta32.ExecuteReader
                DataReader32.Read()
                movimentoC = DataReader32.Item(0)
                DataReader32.Close()
                Dim c1 As Double
                c1 = 0
                If movimentoC > 0 Then
                    ' Transfers out, where this warehouse is Magazzino1, are added up row by row
                    ' over the counted rows.
                    Dim conta321dare As String = "SELECT Quantita FROM Movimenti WHERE Merce=" & mercol2 & " and DAta<=#" & datacurva & "# and Tipologia='SPOSTAMENTO' and Magazzino1=" & MAGAZZINO(ComboBox1.SelectedIndex)
                    Dim conta321 As OleDbCommand = New OleDbCommand(conta321dare, objConnection)
                    Dim DataReader321 As OleDbDataReader
                    DataReader321 = conta321.ExecuteReader
                    Dim valore As Object
                    For y As Integer = 0 To movimentoC - 1
                        DataReader321.Read()
                        valore = DataReader321.Item(0)
                        c1 = c1 + DataReader321.Item(0)
                    Next y
                    DataReader321.Close()
                End If

                Dim conta33dare As String = "SELECT count(*) FROM Movimenti WHERE Merce=" & mercol2 & " and DAta<=#" & datacurva & "# and Tipologia='SPOSTAMENTO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                Dim conta33 As OleDbCommand = New OleDbCommand(conta33dare, objConnection)
                Dim DataReader33 As OleDbDataReader
                DataReader33 = conta33.ExecuteReader
                DataReader33.Read()
                movimentoC = DataReader33.Item(0)
                DataReader33.Close()
                Dim d1 As Double
                d1 = 0
                If movimentoC > 0 Then
                    ' Transfers in, where this warehouse is Magazzino2, are added up the same way.
                    Dim conta331dare As String = "SELECT Quantita FROM Movimenti WHERE Merce=" & mercol2 & " and DAta<=#" & datacurva & "# and Tipologia='SPOSTAMENTO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                    Dim conta331 As OleDbCommand = New OleDbCommand(conta331dare, objConnection)
                    Dim DataReader331 As OleDbDataReader
                    DataReader331 = conta331.ExecuteReader
                    Dim valore As Object
                    For y As Integer = 0 To movimentoC - 1
                        DataReader331.Read()
                        valore = DataReader331.Item(0)
                        d1 = d1 + DataReader331.Item(0)
                    Next y
                    DataReader331.Close()
                End If

                Dim DA As Double
                ' Loads plus transfers in, minus sales plus transfers out. For example, CARICO 10,
                ' transfers in 3, SCARICO 4 and transfers out 2 give 10 + 3 - (4 + 2) = 7.
                DA = a1 + d1 - (b1 + c1)


                TextBox14.Text = DA
            End If

            ' The connection is closed here only on success. The Errore path leaves it as it was.
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End If
Errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf _
                & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim writer As String
            writer = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(writer, _
             System.DateTime.Now.Day.ToString & "/" & _
             System.DateTime.Now.Month.ToString & "/" & _
             System.DateTime.Now.Year.ToString & _
             " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & _
             " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf _
             )
        Else

        End If
    End Sub


    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        ' Lets through digits, Backspace (8) and Enter (13), and drops every other typed key.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 13 Then
            e.Handled = True
        End If
    End Sub

End Class
