' Turns the current customer's records in a MySQL database into several outputs: a printed letter
' page, a detailed subscription summary, a dated list of payments with totals by payment method,
' and the visibility of the unpaid-entries button. Each method here that queries the database
' opens the shared objConnection if it is closed and closes it before returning normally. The
' customer is identified by the ID field. The Load handler refreshes ID from zAnagraficaClienti
' when that form is visible and copies it into TextBox35, which cercaSituazioneGlob uses as its
' query parameter. Three buttons only reopen other forms as MDI children of Principale.
Imports MySql.Data.MySqlClient

Partial Public Class zSchedaCliente
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The three running totals are reset at the start of cercaSituazioneGlob, added to row by row
    ''' from the rounded amounts in column 4 of DataGridView3, and written to TextBox13, TextBox8
    ''' and TextBox7 at the end.
    ''' </summary>
    Dim TOTcontanti As Double
    Dim TOTAssegni As Double
    Dim TOTCarta As Double

    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents DateTimePicker7 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePicker8 As System.Windows.Forms.DateTimePicker
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' Draws a single page: the background image scaled to 800x1000, a header from the first
    ''' DatiFatture row, the customer name twice, and a place-and-date line at y 550. chifa keeps
    ''' column 5 of DatiFatture for that last line and stays empty when the table has no rows, so
    ''' the line then starts with a space.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim stampafont As New Font("Arial", 10)

        Dim cmd As New MySqlCommand
        Dim str, chifa As String
        chifa = ""
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmd.Connection = objConnection

        ' The count is checked first so the header is only drawn when a row exists; reading rd(1)
        ' with no current row would throw.
        str = "SELECT count(*) FROM DatiFatture"
        Dim queryOlddati As New MySqlCommand(str, objConnection)
        Dim reader As MySqlDataReader = queryOlddati.ExecuteReader
        Dim num As Integer
        reader.Read()
        num = reader(0)
        reader.Close()
        ' The image is drawn before any text so the text lands on top of it.
        e.Graphics.DrawImage(ArcImg.PictureBox4.Image, 0, 0, 800, 1000)

        If num > 0 Then
            str = "SELECT * FROM DatiFatture"
            Dim anagOlddati As New MySqlCommand(str, objConnection)
            Dim rd As MySqlDataReader = anagOlddati.ExecuteReader
            ' Only the first DatiFatture row is used, whatever the count.
            rd.Read()

            ' Header lines are stacked by font height at y = 10 + n*hRiga; for example, with hRiga
            ' 16 the P.Iva line sits at 10 + 4*16 = 74.
            Dim hRiga As Single = stampafont.GetHeight(e.Graphics)
            e.Graphics.DrawString(rd(1), stampafont, Brushes.Black, 10, 10)  'nome
            e.Graphics.DrawString("Via " & rd(2) & "N° " & rd(3), stampafont, Brushes.Black, 10, 10 + hRiga) 'indirizzo
            e.Graphics.DrawString(rd(4) & " - " & rd(5), stampafont, Brushes.Black, 10, 10 + 2 * hRiga)  'città
            chifa = rd(5).ToString

            e.Graphics.DrawString("Cod.F. " & rd(7), stampafont, Brushes.Black, 10, 10 + 3 * hRiga)
            e.Graphics.DrawString("P.Iva  " & rd(8), stampafont, Brushes.Black, 10, 10 + 4 * hRiga)
            rd.Close()
        End If

        e.Graphics.DrawString("Sig. " & TextBox2.Text & " " & TextBox1.Text, stampafont, Brushes.Black, 540, 120)
        e.Graphics.DrawString("Egr. Sig. " & TextBox2.Text & " " & TextBox1.Text, stampafont, Brushes.Black, 60, 210)

        ' The Privacy count picks the date source. With no record, today's date is printed as
        ' day/month/year without zero padding, so day 5 and month 3 give 5/3/ followed by the
        ' year. Otherwise the stored Data value is used.
        str = "SELECT Count(*) FROM Privacy WHERE Cliente=" & ID & ""

        Dim privacy As New MySqlCommand(str, objConnection)
        Dim reader2 As MySqlDataReader = privacy.ExecuteReader
        reader2.Read()
        num = reader2(0)
        reader2.Close()
        If num = 0 Then
            e.Graphics.DrawString(chifa & " " & Today.Day & "/" & Today.Month & "/" & Today.Year, stampafont, Brushes.Black, 60, 550)
        Else
            str = "SELECT Data FROM Privacy WHERE Cliente=" & ID & ""

            Dim privacy2 As New MySqlCommand(str, objConnection)
            Dim reader3 As MySqlDataReader = privacy2.ExecuteReader
            reader3.Read()
            ' Takes the first ten characters of the Data value's text, so the printed part follows
            ' the current culture's date format. Substring throws if that text is shorter than ten
            ' characters.
            e.Graphics.DrawString(chifa & " " & reader3(0).ToString.Substring(0, 10), stampafont, Brushes.Black, 60, 550)
            reader3.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    Private Sub Button19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button19.Click
        ' VB default form instances are disposed by Close, so the next reference creates a fresh
        ' form, which is then shown inside Principale.
        ScriviMail.Close()
        ScriviMail.MdiParent = Principale
        ScriviMail.Show()
    End Sub

    Private Sub Button20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button20.Click
        ' Same close-then-reopen pattern as Button19.
        zLettere.Close()
        zLettere.MdiParent = Principale
        zLettere.Show()
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        ' Same close-then-reopen pattern, for the unpaid-entries form.
        InsolutiCliente.Close()
        InsolutiCliente.MdiParent = Principale
        InsolutiCliente.Show()
    End Sub

    ''' <summary>
    ''' Builds a text summary for the subscription whose ID is column 0 of the selected
    ''' DataGridView2 row. Service rows come from ABBControlS joined to ServiziOLD, product rows
    ''' from ABBControlP joined to Merce, and then the package price or discount is added. The
    ''' result is shown in one message box.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        Dim msg As String
        Dim ID_Pacchetto As Integer
        ' Stays 0 when neither table has rows, which skips the pacchetti lookup. Otherwise it
        ' holds column 2 of the last row read, so only one package line is ever added.
        ID_Pacchetto = 0
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim str, Str2 As String

        Dim r, x As Integer
        Str2 = "Situazione dettagliata:" & vbCr & vbCr
        str = "SELECT count(*) FROM ABBControlS WHERE IDCliente=" & ID & " AND IDAbbonamento=@IDAbbonamento"
        Dim verif As New MySqlCommand(str, objConnection)
        ' DataGridView2 needs a current row here; otherwise CurrentRow.Index throws.
        verif.Parameters.AddWithValue("@IDAbbonamento", DataGridView2.Item(0, DataGridView2.CurrentRow.Index).Value)
        Dim reader2 As MySqlDataReader = verif.ExecuteReader
        reader2.Read()
        r = reader2(0)
        reader2.Close()

        If r > 0 Then
            str = "SELECT * FROM ABBControlS WHERE IDCliente=" & ID & " AND IDAbbonamento=@IDAbbonamento"
            Dim verif3 As New MySqlCommand(str, objConnection)
            verif3.Parameters.AddWithValue("@IDAbbonamento", DataGridView2.Item(0, DataGridView2.CurrentRow.Index).Value)
            Dim src3 As MySqlDataReader = verif3.ExecuteReader
            ' The rows are buffered in a DataTable and the MySqlDataReader is closed because the
            ' MySQL connector allows one open reader per connection, and each row needs its own
            ' ServiziOLD query on that connection.
            Dim tab3 As New DataTable
            tab3.Load(src3)
            src3.Close()
            Dim reader3 As DataTableReader = tab3.CreateDataReader
            ' The loop runs r times, taking the count from the query just before.
            For t As Integer = 0 To (r - 1)
                reader3.Read()
                ID_Pacchetto = reader3(2)

                str = "SELECT * FROM ServiziOLD WHERE ID=" & reader3(3)
                Dim verif4 As New MySqlCommand(str, objConnection)
                Dim reader4 As MySqlDataReader = verif4.ExecuteReader
                reader4.Read()
                ' Column 5 chooses the wording: DURATA prints the end value from column 7, and
                ' QUANTITA prints the remaining uses. Column 9 then adds "pagato" for ABBONAMENTO
                ' or the column 10 percentage for SCONTO. Any other combination adds no line.
                Select Case reader3(5)
                    Case "DURATA"
                        Select Case reader3(9)
                            Case "ABBONAMENTO"
                                Str2 &= reader4(2).ToString & " fino al " & reader3(7) & " pagato" & vbCr
                            Case "SCONTO"
                                Str2 &= reader4(2).ToString & " fino al " & reader3(7) & " sconto del " & reader3(10) & "%" & vbCr
                        End Select
                    Case "QUANTITA"
                        Select Case reader3(9)
                            Case "ABBONAMENTO"
                                ' & binds looser than -, so the subtraction runs first: column 8 =
                                ' 10 and column 11 = 3 print "Ancora n° 7".
                                Str2 &= reader4(2).ToString & " Ancora n° " & reader3(8) - reader3(11) & " pagato" & vbCr
                            Case "SCONTO"
                                Str2 &= reader4(2).ToString & " Ancora n° " & reader3(8) - reader3(11) & " sconto del " & reader3(10) & "%" & vbCr
                        End Select
                End Select
                reader4.Close()
            Next
            reader3.Close()
        End If
        Str2 &= vbCr
        ' The product half repeats the service logic on ABBControlP, with Merce column 3 as the
        ' printed label.
        str = "SELECT count(*) FROM ABBControlP WHERE IDCliente=" & ID & " AND IDAbbonamento=@IDAbbonamento"
        Dim verifP As New MySqlCommand(str, objConnection)
        verifP.Parameters.AddWithValue("@IDAbbonamento", DataGridView2.Item(0, DataGridView2.CurrentRow.Index).Value)
        Dim readerP As MySqlDataReader = verifP.ExecuteReader
        readerP.Read()
        x = readerP(0)
        readerP.Close()
        If x > 0 Then
            str = "SELECT * FROM ABBControlP WHERE IDCliente=" & ID & " AND IDAbbonamento=@IDAbbonamento"
            Dim verifP3 As New MySqlCommand(str, objConnection)
            verifP3.Parameters.AddWithValue("@IDAbbonamento", DataGridView2.Item(0, DataGridView2.CurrentRow.Index).Value)
            Dim srcP3 As MySqlDataReader = verifP3.ExecuteReader
            Dim tabP3 As New DataTable
            tabP3.Load(srcP3)
            srcP3.Close()
            Dim readerP3 As DataTableReader = tabP3.CreateDataReader
            For t As Integer = 0 To (x - 1)
                readerP3.Read()
                ID_Pacchetto = readerP3(2)

                str = "SELECT * FROM Merce WHERE ID=" & readerP3(3)
                Dim verifmerce As New MySqlCommand(str, objConnection)
                Dim readermerce As MySqlDataReader = verifmerce.ExecuteReader
                readermerce.Read()
                Select Case readerP3(5)
                    Case "DURATA"
                        Select Case readerP3(9)
                            Case "ABBONAMENTO"
                                Str2 &= readermerce(3).ToString & " fino al " & readerP3(7) & " pagato" & vbCr
                            Case "SCONTO"
                                Str2 &= readermerce(3).ToString & " fino al " & readerP3(7) & " sconto del " & readerP3(10) & "%" & vbCr
                        End Select
                    Case "QUANTITA"
                        Select Case readerP3(9)
                            Case "ABBONAMENTO"
                                Str2 &= readermerce(3).ToString & " Ancora n° " & readerP3(8) - readerP3(11) & " pagato" & vbCr
                            Case "SCONTO"
                                Str2 &= readermerce(3).ToString & " Ancora n° " & readerP3(8) - readerP3(11) & " sconto del " & readerP3(10) & "%" & vbCr
                        End Select
                End Select
                readermerce.Close()
            Next
            readerP3.Close()
        End If

        If ID_Pacchetto <> 0 Then
            ' When Modo is SCONTO the package discount percentage is printed; any other mode
            ' prints the price.
            str = "SELECT Modo,Prezzo,Sconto FROM pacchetti WHERE ID=" & ID_Pacchetto
            Dim query1 As New MySqlCommand(str, objConnection)
            Dim readerpac As MySqlDataReader = query1.ExecuteReader
            readerpac.Read()
            If readerpac(0).ToString = "SCONTO" Then
                Str2 &= "Sconto " & readerpac(2) & "%" & vbCr
            Else
                Str2 &= "Prezzo €" & readerpac(1) & vbCr
            End If
            readerpac.Close()
        End If

        ' The "nothing found" message appears only when both counts are zero; a package line alone
        ' is never shown.
        If r = 0 And x = 0 Then
            msg = "Nessun elemento trovato!"
            MsgBox(msg, vbInformation)
        Else
            MsgBox(Str2, vbInformation)

        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Recomputes whether Button11 should be visible.
        controlloINSOLUTI()
    End Sub

    ''' <summary>
    ''' Keeps the start date (DateTimePicker8) from passing the end date by pulling it back to the
    ''' end value. The reassignment fires ValueChanged once more, which then stops because the dates
    ''' are equal.
    ''' </summary>
    Private Sub DateTimePicker8_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker8.ValueChanged
        Dim data1 As DateTime = DateTimePicker8.Value
        Dim data2 As DateTime = DateTimePicker7.Value
        If data1.Date > data2.Date Then
            DateTimePicker8.Value = DateTimePicker7.Value
        End If
    End Sub

    ''' <summary>
    ''' Mirror rule: an end date earlier than the start date is pushed forward to the start value.
    ''' </summary>
    Private Sub DateTimePicker7_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker7.ValueChanged
        Dim data1 As DateTime = DateTimePicker7.Value
        Dim data2 As DateTime = DateTimePicker8.Value
        If data1.Date < data2.Date Then
            DateTimePicker7.Value = DateTimePicker8.Value
        End If
    End Sub

    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        ' The grid is cleared first because cercaSituazioneGlob adds rows and fills them by index
        ' from 0, assuming it starts empty.
        DataGridView3.Rows.Clear()
        cercaSituazioneGlob()
    End Sub

    Private Sub cercaSituazioneGlob()
        TOTcontanti = 0
        TOTAssegni = 0
        TOTCarta = 0
        ' The bounds are unpadded day/month/year strings passed to Principale.DataMySql with mode
        ' "D". Both bounds are inclusive in the queries.
        Dim DataStart As String = DateTimePicker8.Value.Day & "/" & DateTimePicker8.Value.Month & "/" & DateTimePicker8.Value.Year
        Dim Datastop As String = DateTimePicker7.Value.Day & "/" & DateTimePicker7.Value.Month & "/" & DateTimePicker7.Value.Year

        Dim str As String = ""
        Dim num As Integer
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' The administrator sees every StatCli row; other users see only rows with CH='S'. The
        ' count and the select must use the same filter so that num matches the rows read.
        If Principale.TextBox1.Text = "Amministratore" Then
            str = "SELECT count(*) FROM StatCli WHERE DATA>='" & Principale.DataMySql(DataStart, "D") & "' AND DATA<='" & Principale.DataMySql(Datastop, "D") & "' AND IDCliente=@IDCliente"
        Else
            str = "SELECT count(*) FROM StatCli WHERE DATA>='" & Principale.DataMySql(DataStart, "D") & "' AND DATA<='" & Principale.DataMySql(Datastop, "D") & "' AND CH='S' AND IDCliente=@IDCliente"
        End If
        Dim query1 As New MySqlCommand(str, objConnection)
        query1.Parameters.AddWithValue("@IDCliente", TextBox35.Text)
        Dim reader As MySqlDataReader = query1.ExecuteReader
        reader.Read()
        num = reader(0)
        reader.Close()


        ' When nothing matches, the grid stays empty and the total boxes show zero.
        If num > 0 Then
            ' Adds num empty rows at once, which the loop then fills cell by cell using index a.
            DataGridView3.Rows.Add(num)
            If Principale.TextBox1.Text = "Amministratore" Then
                str = "SELECT * FROM StatCli WHERE DATA>='" & Principale.DataMySql(DataStart, "D") & "' AND DATA<='" & Principale.DataMySql(Datastop, "D") & "' AND IDCliente=@IDCliente"
            Else
                str = "SELECT * FROM StatCli WHERE DATA>='" & Principale.DataMySql(DataStart, "D") & "' AND DATA<='" & Principale.DataMySql(Datastop, "D") & "' AND CH='S' AND IDCliente=@IDCliente"
            End If
            Dim query2 As New MySqlCommand(str, objConnection)
            query2.Parameters.AddWithValue("@IDCliente", TextBox35.Text)
            Dim reader2 As MySqlDataReader = query2.ExecuteReader

            For a As Integer = 0 To (num - 1)
                reader2.Read()

                ' Rows whose column 8 is "N" are coloured blue.
                If reader2(8).ToString = "N" Then
                    DataGridView3.Rows(a).DefaultCellStyle.ForeColor = Color.Blue
                End If

                DataGridView3.Item(0, a).Value = reader2(0)
                DataGridView3.Item(1, a).Value = reader2(5).ToString & " / " & reader2(6).ToString
                DataGridView3.Item(2, a).Value = reader2(7)
                DataGridView3.Item(3, a).Value = reader2(3)
                ' Amount = column 4 × column 7 rounded to two decimals; for example, 4.5 × 3 gives
                ' 13.5.
                DataGridView3.Item(4, a).Value = (Math.Round((reader2(4) * reader2(7)), 2))
                DataGridView3.Item(5, a).Value = reader2(9)
                'Totale contanti
                Select Case reader2(9).ToString
                    ' Payment types other than these three are listed but add to no total, so the
                    ' overall total leaves them out too.
                    Case "Contanti"
                        TOTcontanti += DataGridView3.Item(4, a).Value
                    Case "Assegni"
                        TOTAssegni += DataGridView3.Item(4, a).Value
                    Case "Carta"
                        TOTCarta += DataGridView3.Item(4, a).Value
                End Select
            Next
            reader2.Close()
        End If
        ' CStr formats the totals with the current culture.
        TextBox13.Text = CStr(TOTcontanti)
        TextBox8.Text = CStr(TOTAssegni)
        TextBox7.Text = CStr(TOTCarta)
        TextBox17.Text = CStr(TOTcontanti + TOTAssegni + TOTCarta)

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    Private Sub DataGridView3_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView3.CellContentClick

    End Sub

    ''' <summary>
    ''' Loads the card of the customer selected in zAnagraficaClienti, as SchedaCliente_Load does
    ''' for the local card.
    ''' </summary>
    Private Sub zSchedaCliente_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' When zAnagraficaClienti is not visible, ID keeps whatever value it already had.
        If zAnagraficaClienti.Visible = True Then
            ID = zAnagraficaClienti.DataGridView1.Item(0, zAnagraficaClienti.DataGridView1.CurrentRow.Index).Value
        End If

        ' CheckBox3 is shown only to the administrator.
        If Principale.TextBox1.Text <> "Amministratore" Then
            CheckBox3.Visible = False
        Else
            CheckBox3.Visible = True
        End If
        TextBox35.Text = ID

        ' The string "01/month/year" is converted to a Date using the current culture's day/month
        ' order.
        DateTimePicker2.Value = "01/" & Date.Today.Month & "/" & Date.Today.Year
        ' Last day of the current month, from Date.DaysInMonth.
        DateTimePicker3.Value = New Date(Date.Today.Year, Date.Today.Month, Date.DaysInMonth(Date.Today.Year, Date.Today.Month))

        riempicampianagrafica()
        cotrolloprivacy()
        rimpicomboora()
        riempilistaappuntamenti()
        Mostra()
        ' DataGridView2 is emptied before Riempilista2 refills it.
        DataGridView2.Rows.Clear()
        Riempilista2()
        controlloINSOLUTI()
    End Sub

    ''' <summary>
    ''' Shows Button11 only when the customer has at least one unpaid entry (negative Insoluto).
    ''' </summary>
    Private Sub controlloINSOLUTI()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' Insoluto*(-1) > 0 counts only negative Insoluto values; zero and NULL are not counted.
        Dim cmd As New MySqlCommand("SELECT count(*) FROM Servito WHERE IDCliente=@IDCliente AND (Insoluto*(-1))>0", objConnection)
        cmd.Parameters.AddWithValue("@IDCliente", ID)
        Dim numInsoluti As Integer = CInt(cmd.ExecuteScalar())

        If numInsoluti > 0 Then
            Button11.Visible = True
        Else
            Button11.Visible = False
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

End Class
