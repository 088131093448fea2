' Customer-record form code that prints a privacy page, opens the mail and unpaid-items forms,
' shows a detailed subscription summary in a message box, and fills a date-range sales grid with
' totals by payment method. Every database routine here shares objConnection, opening it only if
' it is closed and closing it at the end, and filters by the customer key ID or TextBox35. The
' sales search depends on the grid being cleared first and on the two date pickers keeping start
' not after end; it resets and then rebuilds the three running totals on each run.
Imports System.Data
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports System.IO

Imports System
Imports System.Drawing.Printing

Partial Public Class SchedaCliente
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Output boxes filled at the end of cercaSituazioneGlob: TextBox8 gets the Assegni total,
    ''' TextBox7 the Carta total and TextBox17 the sum of cash, cheques and card.
    ''' </summary>
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox

#Region "Dichiarazioni variabili locali"

    ''' <summary>
    ''' Running totals per payment method, zeroed at the start of each search and summed from grid
    ''' column 4. Rows with a payment type other than Contanti, Assegni or Carta are shown but
    ''' counted in none of them.
    ''' </summary>
    Dim TOTcontanti, TOTAssegni, TOTCarta As Double

#End Region

#Region "Stampa PDF - leggibile da browser"

    ''' <summary>
    ''' Draws one page: the template image stretched to 800x1000, the first DatiFatture row as a
    ''' header block, the customer surname and name at two positions, then at y=550 the value taken
    ''' from DatiFatture column 5 followed by either today's date or the stored privacy date.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        'STAMPO SU DOCUMENTI PDF

        'apro connessione al DB
        Dim COUNTdatiP, conta As Integer

        ' The height of this font sets the line spacing of the header block.
        Dim fnt2 As Font = New Font("Arial", 10)

        Dim cmdDatiP As OleDbCommand = New OleDbCommand
        Dim cmdCount As OleDbCommand
        Dim sqlDatiP As OleDbDataReader
        Dim rdCount As OleDbDataReader

        Dim PIVAazienda As String = ""

        ' The connection is opened here and closed at the end of the handler, so each printed page
        ' opens and closes it once.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        cmdDatiP.Connection = objConnection
        Dim strSQLp, strSQLcount As String

        ' The count is read first so that the header reader is only opened and read when the table
        ' has at least one row.
        strSQLcount = "SELECT count(*) FROM DatiFatture"
        cmdCount = New OleDbCommand(strSQLcount, objConnection)
        rdCount = cmdCount.ExecuteReader()
        rdCount.Read()
        conta = rdCount(0)
        rdCount.Close()

        'prendo dal picturebox con immagine modello privacy
        e.Graphics.DrawImage(ArcImg.PictureBox4.Image, 0, 0, 800, 1000)

        If conta > 0 Then

            ' Only the first row returned is used; any further rows are ignored.
            strSQLp = "SELECT * FROM DatiFatture"
            cmdDatiP = New OleDbCommand(strSQLp, objConnection)
            sqlDatiP = cmdDatiP.ExecuteReader()

            sqlDatiP.Read()

            ' Each header line sits one font height below the previous one; with a height of 16
            ' the five lines land at y = 10, 26, 42, 58 and 74.
            Dim hRiga As Single = fnt2.GetHeight(e.Graphics)
            e.Graphics.DrawString(sqlDatiP(1), fnt2, Brushes.Black, 10, 10)
            e.Graphics.DrawString("Via " & sqlDatiP(2) & "N° " & sqlDatiP(3), fnt2, Brushes.Black, 10, 10 + hRiga)
            e.Graphics.DrawString(sqlDatiP(4) & " - " & sqlDatiP(5), fnt2, Brushes.Black, 10, 10 + 2 * hRiga)
            ' Keeps column 5 for the line drawn at y=550; it stays empty when DatiFatture has no
            ' rows.
            PIVAazienda = sqlDatiP(5).ToString
            e.Graphics.DrawString("Cod.F. " & sqlDatiP(7), fnt2, Brushes.Black, 10, 10 + 3 * hRiga)
            e.Graphics.DrawString("P.Iva  " & sqlDatiP(8), fnt2, Brushes.Black, 10, 10 + 4 * hRiga)

        End If

        e.Graphics.DrawString("Sig. " & Me.TextBox2.Text & " " & Me.TextBox1.Text, fnt2, Brushes.Black, 540, 120)
        e.Graphics.DrawString("Egr. Sig. " & Me.TextBox2.Text & " " & Me.TextBox1.Text, fnt2, Brushes.Black, 60, 210)

        'STAMPO I DATI PERSONALI.......
        'CONTROLLO ESISTENZA DELLE PRIVACY
        strSQLcount = "SELECT Count(*) FROM Privacy WHERE Cliente=" & ID & ""
        cmdCount = New OleDbCommand(strSQLcount, objConnection)
        rdCount = cmdCount.ExecuteReader()
        rdCount.Read()
        COUNTdatiP = rdCount(0)
        rdCount.Close()

        ' With no privacy row, today's date is printed as day/month/year with no zero padding.
        If COUNTdatiP = 0 Then  'non esiste la privacy
            e.Graphics.DrawString(PIVAazienda & " " & Date.Today.Day & "/" & Date.Today.Month & "/" & Date.Today.Year, fnt2, Brushes.Black, 60, 550)
        Else                     'esiste una privacy
            Dim cmdDPriv As OleDbCommand
            Dim sqlDPriv As OleDbDataReader
            ' With one or more privacy rows, only the first row read is used. Substring(0, 10)
            ' keeps the first ten characters of the Data value's text, so that text must be at
            ' least ten characters long or Substring throws.
            strSQLcount = "SELECT Data FROM Privacy WHERE Cliente=" & ID & ""
            cmdDPriv = New OleDbCommand(strSQLcount, objConnection)
            sqlDPriv = cmdDPriv.ExecuteReader()
            sqlDPriv.Read()
            e.Graphics.DrawString(PIVAazienda & " " & sqlDPriv(0).ToString.Substring(0, 10), fnt2, Brushes.Black, 60, 550)
            sqlDPriv.Close()

        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()

        End If

    End Sub


#End Region

#Region "Invio Mail"

    ''' <summary>
    ''' Closing first shuts any ScriviMail window that is already open; the form is then shown as an
    ''' MDI child of Principale.
    ''' </summary>
    Private Sub Button19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button19.Click
        ScriviMail.Close()
        ScriviMail.MdiParent = Principale
        ScriviMail.Show()
    End Sub

#End Region

#Region "Inventario Prodotti-Servizi Usati "

    ''' <summary>
    ''' Shared by Button11 and Button28; it uses the same close, reparent and show sequence for
    ''' InsolutiCliente.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click, Button28.Click
        InsolutiCliente.Close()
        InsolutiCliente.MdiParent = Principale
        InsolutiCliente.Show()
    End Sub

#End Region

#Region "Situazione dettagliata Articoli Venduti FULL "

    ''' <summary>
    ''' Builds one text block for the subscription in the current row of DataGridView2, whose first
    ''' cell supplies the key. Service lines come from ABBControlS with names from ServiziOLD, and
    ''' product lines come from ABBControlP with names from Merce. A package line is added when one
    ''' is linked. DataGridView2 must have a current row, or the key lookup fails.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click

        Dim CommCont, strconta As String
        Dim rv, comm, commS, CMDs As OleDbCommand
        Dim rdCONTA As OleDbDataReader
        Dim rdSERV, rdserviziMX As OleDbDataReader
        Dim Pacchetto As Integer = 0
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        Dim SituazioneC As String = "Situazione dettagliata:" & vbCr & vbCr

        ' Counting first fixes how many rows the loop below reads; the SELECT uses the same
        ' filter, so the count and the rows match.
        CommCont = "SELECT count(*) FROM ABBControlS WHERE IDCliente=" & ID & " AND IDAbbonamento=?"

        comm = New OleDbCommand(CommCont, objConnection)
        comm.Parameters.AddWithValue("?", DataGridView2.Item(0, DataGridView2.CurrentRow.Index).Value)
        rdCONTA = comm.ExecuteReader()
        rdCONTA.Read()
        Dim conta As Integer = rdCONTA(0)
        rdCONTA.Close()

        If conta > 0 Then

            CommCont = "SELECT * FROM ABBControlS WHERE IDCliente=" & ID & " AND IDAbbonamento=?"
            commS = New OleDbCommand(CommCont, objConnection)
            commS.Parameters.AddWithValue("?", DataGridView2.Item(0, DataGridView2.CurrentRow.Index).Value)
            rdSERV = commS.ExecuteReader()
            For ii = 0 To conta - 1
                rdSERV.Read()
                ' Pacchetto is overwritten on every row, so the package shown is the one linked to
                ' the last row read, whether that is a service or a product.
                Pacchetto = rdSERV(2)

                CommCont = "SELECT * FROM ServiziOLD WHERE ID=?"
                CMDs = New OleDbCommand(CommCont, objConnection)
                ' Column 3 of the control row is the key looked up in ServiziOLD; its column 2
                ' gives the text shown.
                CMDs.Parameters.AddWithValue("?", rdSERV(3))
                rdserviziMX = CMDs.ExecuteReader()
                rdserviziMX.Read()
                ' Column 5 selects the DURATA or QUANTITA wording and column 9 selects ABBONAMENTO
                ' or SCONTO. Any other value in either column adds no line for that row.
                Select Case rdSERV(5)
                    Case "DURATA"
                        Select Case rdSERV(9)
                            Case "ABBONAMENTO"
                                SituazioneC = SituazioneC & rdserviziMX(2).ToString & " fino al " & rdSERV(7) & " pagato" & vbCr
                            Case "SCONTO"
                                SituazioneC = SituazioneC & rdserviziMX(2).ToString & " fino al " & rdSERV(7) & " sconto del " & rdSERV(10) & "%" & vbCr

                        End Select
                    Case "QUANTITA"
                        Select Case rdSERV(9)
                            Case "ABBONAMENTO"
                                ' The subtraction runs before the & joins, so with column 8 = 10
                                ' and column 11 = 3 the line reads "Ancora n° 7".
                                SituazioneC = SituazioneC & rdserviziMX(2).ToString & " Ancora n° " & rdSERV(8) - rdSERV(11) & " pagato" & vbCr
                            Case "SCONTO"
                                SituazioneC = SituazioneC & rdserviziMX(2).ToString & " Ancora n° " & rdSERV(8) - rdSERV(11) & " sconto del " & rdSERV(10) & "%" & vbCr

                        End Select


                End Select
                rdserviziMX.Close()

            Next
            rdSERV.Close()

        End If

        ' The extra line break separates the service lines from the product lines.
        SituazioneC = SituazioneC & vbCr

        strconta = "SELECT count(*) FROM ABBControlP WHERE IDCliente=" & ID & " AND IDAbbonamento=?"

        rv = New OleDbCommand(strconta, objConnection)
        rv.Parameters.AddWithValue("?", DataGridView2.Item(0, DataGridView2.CurrentRow.Index).Value)
        rdCONTA = rv.ExecuteReader()
        rdCONTA.Read()
        Dim contaProd As Integer = rdCONTA(0)
        rdCONTA.Close()

        'RICERCA prodotti
        If contaProd > 0 Then
            Dim comm2 As OleDbCommand
            Dim rd2 As OleDbDataReader
            strconta = "SELECT * FROM ABBControlP WHERE IDCliente=" & ID & " AND IDAbbonamento=?"
            comm2 = New OleDbCommand(strconta, objConnection)
            comm2.Parameters.AddWithValue("?", DataGridView2.Item(0, DataGridView2.CurrentRow.Index).Value)
            rd2 = comm2.ExecuteReader()
            For ii = 0 To contaProd - 1
                rd2.Read()
                ' Same layout as the service loop, but the name comes from column 3 of Merce.
                Pacchetto = rd2(2)
                strconta = "SELECT * FROM Merce WHERE ID=?"

                Dim CMDprod As OleDbCommand = New OleDbCommand(strconta, objConnection)
                CMDprod.Parameters.AddWithValue("?", rd2(3))
                Dim rdprodotti As OleDbDataReader = CMDprod.ExecuteReader()
                rdprodotti.Read()
                Select Case rd2(5)
                    Case "DURATA"
                        Select Case rd2(9)
                            Case "ABBONAMENTO"
                                SituazioneC = SituazioneC & rdprodotti(3).ToString & " fino al " & rd2(7) & " pagato" & vbCr
                            Case "SCONTO"
                                SituazioneC = SituazioneC & rdprodotti(3).ToString & " fino al " & rd2(7) & " sconto del " & rd2(10) & "%" & vbCr
                        End Select
                    Case "QUANTITA"
                        Select Case rd2(9)
                            Case "ABBONAMENTO"
                                ' Remaining quantity is column 8 minus column 11, exactly as in
                                ' the service loop.
                                SituazioneC = SituazioneC & rdprodotti(3).ToString & " Ancora n° " & rd2(8) - rd2(11) & " pagato" & vbCr
                            Case "SCONTO"
                                SituazioneC = SituazioneC & rdprodotti(3).ToString & " Ancora n° " & rd2(8) - rd2(11) & " sconto del " & rd2(10) & "%" & vbCr
                        End Select
                End Select

                rdprodotti.Close()

            Next
            rd2.Close()

        End If

        'INSERISCO INFO PACCHETTO SE ESISTE
        If Pacchetto <> 0 Then
            Dim CMDPack As OleDbCommand

            ' Shows the discount percentage when Modo is SCONTO; any other Modo shows the price.
            strconta = "SELECT Modo,Prezzo,Sconto FROM pacchetti WHERE ID=" & Pacchetto
            CMDPack = New OleDbCommand(strconta, objConnection)
            Dim rdPack As OleDbDataReader = CMDPack.ExecuteReader()
            rdPack.Read()
            If rdPack(0).ToString = "SCONTO" Then
                SituazioneC = SituazioneC & "Sconto " & rdPack(2) & "%" & vbCr
            Else
                SituazioneC = SituazioneC & "Prezzo €" & rdPack(1) & vbCr
            End If
            rdPack.Close()

        End If

        ' When neither table has rows, Pacchetto is still 0, so no package lookup has run and only
        ' the "nothing found" message appears.
        If conta = 0 And contaProd = 0 Then
            MsgBox("Nessun elemento trovato!", vbInformation)
        Else
            MsgBox(SituazioneC, vbInformation)
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Both check boxes trigger the same refresh through controlloINSOLUTI.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged, CheckBox6.CheckedChanged
        controlloINSOLUTI()
    End Sub


#Region "TAB Situazione smart"

    ''' <summary>
    ''' Fills DataGridView3 with StatCli rows for the customer in TextBox35 within the picker range,
    ''' newest first. It accumulates each row's amount into the total for its payment method and
    ''' writes the totals to the four boxes.
    ''' </summary>
    Private Sub cercaSituazioneGlob()

        TOTcontanti = 0
        TOTAssegni = 0
        TOTCarta = 0

        'RICERCA DELLE STAMPE interessanti
        Dim comm As OleDbCommand
        Dim Strcommand As String
        Dim DA, A As String
        Dim DataINIZIO As Date = DateTimePicker8.Value
        ' Dates are written month first inside # delimiters, as date literals in the SQL text, and
        ' the time part of the pickers is dropped. Both bounds are inclusive.
        DA = DataINIZIO.Month & "/" & DataINIZIO.Day & "/" & DataINIZIO.Year
        Dim DataFINE As Date = DateTimePicker7.Value
        A = DataFINE.Month & "/" & DataFINE.Day & "/" & DataFINE.Year

        Strcommand = ""

        'APERTURA CONNESSIONE AI DATABASE
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' The Amministratore user sees every row; any other user only sees rows whose CH field is
        ' 'S'.
        If Principale.TextBox1.Text = "Amministratore" Then
            Strcommand = "SELECT count(*) FROM StatCli WHERE DATA>=#" & DA & "# AND DATA<=#" & A & "# AND IDCliente=?"
        Else
            Strcommand = "SELECT count(*) FROM StatCli WHERE DATA>=#" & DA & "# AND DATA<=#" & A & "# AND CH='S' AND IDCliente=?"
        End If
        Dim rdresult As OleDbDataReader
        comm = New OleDbCommand(Strcommand, objConnection)
        comm.Parameters.AddWithValue("?", TextBox35.Text)
        rdresult = comm.ExecuteReader()
        rdresult.Read()
        Dim conta As Integer = rdresult(0)
        rdresult.Close()

        If conta > 0 Then
            ' Adds conta empty rows and fills them by index from 0. This relies on the grid being
            ' empty beforehand, which Button13 ensures; otherwise the old rows would be
            ' overwritten from the top.
            Me.DataGridView3.Rows.Add(conta)

            If Principale.TextBox1.Text = "Amministratore" Then
                Strcommand = "SELECT * FROM StatCli WHERE DATA>=#" & DA & "# AND DATA<=#" & A & "# AND IDCliente=? ORDER BY DATA DESC,ORA DESC,ID DESC"
            Else

                Strcommand = "SELECT * FROM StatCli WHERE DATA>=#" & DA & "# AND DATA<=#" & A & "# AND CH='S' AND IDCliente=? ORDER BY DATA DESC,ORA DESC,ID DESC"
            End If
            Dim cmd2 As OleDbCommand
            Dim rd2 As OleDbDataReader

            cmd2 = New OleDbCommand(Strcommand, objConnection)
            cmd2.Parameters.AddWithValue("?", TextBox35.Text)
            rd2 = cmd2.ExecuteReader()

            ' Reads exactly conta rows, the count returned by the query with the same filter.
            For nn = 0 To conta - 1
                rd2.Read()
                ' Rows whose column 8 is "N" are shown in blue text.
                If rd2(8).ToString = "N" Then
                    Me.DataGridView3.Rows(nn).DefaultCellStyle.ForeColor = Color.Blue
                End If
                Me.DataGridView3.Item(0, nn).Value = rd2(0)
                Me.DataGridView3.Item(1, nn).Value = (rd2(5)) & " / " & (rd2(6))
                Me.DataGridView3.Item(2, nn).Value = rd2(7)
                Me.DataGridView3.Item(3, nn).Value = rd2(3)

                ' Amount equals column 4 times column 7, rounded to two decimals. For example, 2.5
                ' × 3 gives 7.5, which is then formatted by ControlloDecimali.
                Me.DataGridView3.Item(4, nn).Value = Principale.ControlloDecimali(Math.Round(rd2(4) * rd2(7), 2))

                Me.DataGridView3.Item(5, nn).Value = rd2(9)
                Me.DataGridView3.Item(6, nn).Value = Principale.ControlloDecimali(rd2(14))
                Me.DataGridView3.Item(7, nn).Value = rd2(15)


                Select Case rd2(9).ToString
                    Case "Contanti"
                        ' The totals add the formatted cell value, not the raw product, so they
                        ' depend on that value converting back to a number.
                        TOTcontanti = TOTcontanti + Me.DataGridView3.Item(4, nn).Value
                    Case "Assegni"
                        TOTAssegni = TOTAssegni + Me.DataGridView3.Item(4, nn).Value
                    Case "Carta"
                        TOTCarta = TOTCarta + Me.DataGridView3.Item(4, nn).Value
                End Select

            Next

            rd2.Close()

        End If

        ' These boxes are refreshed on every search. With no rows, they show zero.
        Me.TextBox13.Text = Principale.ControlloDecimali(TOTcontanti)
        Me.TextBox8.Text = Principale.ControlloDecimali(TOTAssegni)
        Me.TextBox7.Text = Principale.ControlloDecimali(TOTCarta)
        Me.TextBox17.Text = Principale.ControlloDecimali(TOTcontanti + TOTAssegni + TOTCarta)

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub
    ''' <summary>
    ''' Keeps the start date from moving past the end date. The reassignment fires ValueChanged
    ''' again, but the dates are then equal, so it stops there.
    ''' </summary>
    Private Sub DateTimePicker8_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker8.ValueChanged
        If DateTimePicker8.Value.Date > DateTimePicker7.Value.Date Then
            DateTimePicker8.Value = DateTimePicker7.Value
        End If
    End Sub

    ''' <summary>
    ''' Mirror rule for the end date: it cannot be set before the start date.
    ''' </summary>
    Private Sub DateTimePicker7_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker7.ValueChanged
        If DateTimePicker7.Value.Date < DateTimePicker8.Value.Date Then
            DateTimePicker7.Value = DateTimePicker8.Value
        End If
    End Sub

    ''' <summary>
    ''' Clearing first is needed because cercaSituazioneGlob adds rows and fills them from index 0.
    ''' </summary>
    Private Sub Button13_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button13.Click
        DataGridView3.Rows.Clear()
        cercaSituazioneGlob()

    End Sub


    Private Sub DataGridView3_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView3.CellContentClick

    End Sub

    ''' <summary>
    ''' Any error raised while loading the clicked row jumps to L0 and skips enabling Button14. On
    ''' success execution falls into L0 with Err.Number at 0, so nothing is reported.
    ''' </summary>
    Private Sub DataGridView3_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView3.CellClick
        On Error GoTo L0
        caricaPERmodifica()
        Me.Button14.Enabled = True
L0:     If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            ' Each error is appended as one line to Error.log in the application's startup folder,
            ' with day/month/year, hour:minute, error number, line and description.
            Dim strPath As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(strPath, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If

    End Sub

#End Region


End Class
