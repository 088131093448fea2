' Writes each document listed in DataGridView1 into the local OleDb invoice tables as an
' electronic-invoice record. Each record gets a Fatture row, a header, VAT rates, the customer, a
' description line, one ContenutoFattura line per matching item, an optional total adjustment
' line, Cassa Previd. lines, a Table01 row and an Operazioni entry. Rows of the other grids belong
' to a document when their column 1 equals the document's column 1 value (ID_DOC). The Fatture
' insert must come first, because its ID is read back by number, year and Numerazione and then
' keys every later insert for that document.
Imports System.Data.OleDb

Partial Public Class FatturePR12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' emettifatturaNORMALE reads these grids. DataGridView1 holds the documents, 2 the item lines,
    ''' 3 the item codes, 16 the per-line SC/MG rows, 6 the document-level SC/MG rows and 5 the
    ''' Cassa Previd. rows.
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

    Private Sub emettifatturaNORMALE()
        'Faccio emissione vera e propria

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim i As Integer = 0

        Try
        For i = 0 To DataGridView1.RowCount - 1
            ' The connection is reopened on each pass because the end of the previous row closes
            ' it.
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            Dim N_DOC As Integer
            Dim ID_DOC As String
            Dim GiornoDoc As Integer
            Dim MeseDoc As Integer
            Dim ANNO_DOC As Integer

            N_DOC = DataGridView1.Item(5, i).Value
            ID_DOC = DataGridView1.Item(1, i).Value
            Dim numerazione As String = Convert.ToString(DataGridView1.Item(6, i).Value)
            ' The column 4 text must have the year at offset 0, the month at 5 and the day at 8.
            ' Text shorter than ten characters throws, and non-digits fail the conversion to
            ' Integer.
            GiornoDoc = DataGridView1.Item(4, i).Value.ToString().Substring(8, 2)
            MeseDoc = DataGridView1.Item(4, i).Value.ToString().Substring(5, 2)
            ANNO_DOC = DataGridView1.Item(4, i).Value.ToString().Substring(0, 4)

            Dim strSQL As String = "INSERT INTO Fatture (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione) VALUES"
            ' Pagamento and ARTIVA are stored empty and ST, SIN and SIM as 0. Numerazione goes
            ' through the single positional ? parameter, so quotes in it need no doubling here.
            strSQL &= " (" & N_DOC & "," & GiornoDoc & "," & MeseDoc & "," & ANNO_DOC & ",''" & ",0,0,0" & ",'',?)"
            Dim objcom1 As OleDbCommand
            objcom1 = New OleDbCommand(strSQL, objConnection)
            objcom1.Parameters.AddWithValue("?", numerazione)
            Dim dadaiCat As OleDbDataAdapter
            dadaiCat = objcom1.ExecuteScalar

            Dim catena As String = ""
            ' catena adds "/" and the numbering only when column 6 is not blank. For number 12 and
            ' numbering "A", the line reads "Fattura Elettronica N°12/A Anno:" followed by the
            ' year.
            If DataGridView1.Item(6, i).Value.ToString().Trim(" ") <> "" Then
                catena = "/" & numerazione.Replace("'", "''")
            End If
            'inserimento intestazione 
            Dim RagSociale As String = TextBox13.Text.Replace("'", "''")
            Dim citta As String = TextBox23.Text.Replace("'", "''")
            Dim via As String = TextBox34.Text.Replace("'", "''")
            Dim stato As String = TextBox25.Text.Replace("'", "''")
            Dim provincia As String = TextBox26.Text.Replace("'", "''")

            Dim reg As String = ComboBox3.Text.Replace("'", "''")
            Dim piva As String = TextBox11.Text.Replace("'", "''")
            Dim cf As String = TextBox12.Text.Replace("'", "''")
            Dim logo As String = ""
            Dim BENE As String = ""


            ' The new invoice is found again by Numero, Anno and Numerazione. Read is not checked,
            ' so with no match reading objReader1(0) throws. With several matches, the first row
            ' returned is used.
            strSQL = "SELECT ID FROM Fatture WHERE Numero=" & N_DOC & " AND Anno=" & ANNO_DOC & " AND Numerazione=?"

            Dim objCommand1 As OleDbCommand = New OleDbCommand(strSQL, objConnection)
            objCommand1.Parameters.AddWithValue("?", numerazione)
            Dim objReader1 As OleDbDataReader = objCommand1.ExecuteReader()
            objReader1.Read()
            Dim idFattura As Integer = objReader1(0)
            objReader1.Close()
            strSQL = "INSERT INTO IntestazioneFattura (Fattura,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (" & idFattura & ",'" & RagSociale & "','" & citta & "','" & via & "','" & stato & "','" & provincia & "','" & reg & "','" & piva & "','" & cf & "','" & logo & "','" & BENE & "')"

            Dim objcom As OleDbCommand
            objcom = New OleDbCommand(strSQL, objConnection)
            Dim dadaiCat1 As OleDbDataAdapter
            dadaiCat1 = objcom.ExecuteScalar

            'faccio inserimento Iva
            strSQL = "INSERT INTO IvaFatture (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & idFattura & "," & My.Forms.Principale.IVA1.Text & "," & My.Forms.Principale.IVA2.Text & "," & My.Forms.Principale.IVA3.Text & "," & My.Forms.Principale.IVA4.Text & ")"

            ' The four rate texts from Principale sit unquoted in the SQL above, so each must read
            ' as a number to the database.
            Dim objcom11 As OleDbCommand
            objcom11 = New OleDbCommand(strSQL, objConnection)
            Dim dadaiCat11 As OleDbDataAdapter
            dadaiCat11 = objcom11.ExecuteScalar

            'faccio inserimento cliente
            Dim tipo As Object = ""

            ' tipo goes into the Intestazione column of ClienteFattura.
            If RadioButton1.Checked = True Then
                tipo = "R"
            Else
                tipo = "CN"

            End If


            strSQL = "INSERT INTO ClienteFattura (Fattura,RagSociale,Cognome,"
            strSQL = strSQL + "Nome,Via,N,CAP,"
            strSQL = strSQL + "Città,Piva,CF,"
            strSQL = strSQL + "Stato,Provincia,Intestazione) VALUES "
            strSQL = strSQL & "(" & idFattura & ",'" & TextBox54.Text.Replace("'", "''") & "','" & TextBox52.Text.Replace("'", "''") & "',"
            strSQL = strSQL + "'" & TextBox53.Text.Replace("'", "''") & "','" & TextBox63.Text.Replace("'", "''") & "','" & TextBox62.Text.Replace("'", "''") & "','" & TextBox61.Text.Replace("'", "''") & "'"
            strSQL = strSQL + ",'" & TextBox60.Text.Replace("'", "''") & "','" & TextBox56.Text.Replace("'", "''") & "','" & TextBox55.Text.Replace("'", "''") & "'"
            strSQL &= ",'" & ComboBox8.Text.Replace("'", "''") & "','" & TextBox59.Text.Replace("'", "''") & "','" & tipo & "')"
            Dim objcom2 As OleDbCommand
            objcom2 = New OleDbCommand(strSQL, objConnection)
            Dim dadaiCat2 As OleDbDataAdapter
            dadaiCat2 = objcom2.ExecuteScalar

            'faccio VOCE DESCRIZIONE PARTE IVA
            Dim descriz As String
            Dim AliqIVA As Double = 0

            descriz = "Fattura Elettronica N°" & N_DOC & catena & " Anno:" & ANNO_DOC & ""
            Dim fissarella As String = ""
            Dim quantità As String = "0"

            Dim codice As String = ""
            Dim prezzoUNI As String = "0"
            Dim prezzoKG As String = "0"
            Dim importo As String = "0"
            Dim prez3 As String = "0"

            ' This first line carries only the description. Quantity, prices, rate and discount
            ' are zero, and the unit and code are empty.
            strSQL = "INSERT INTO ContenutoFattura (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & idFattura & ",'" & descriz & "','" & fissarella & "','" & quantità & "','" & prezzoUNI & "','" & AliqIVA & "','" & prez3 & "','" & codice & "','" & prezzoKG & "')"

            Dim objcom9 As OleDbCommand
            objcom9 = New OleDbCommand(strSQL, objConnection)
            Dim dadaiCat9 As OleDbDataAdapter
            dadaiCat9 = objcom9.ExecuteScalar

            ' Item lines belong to this document when their column 1 equals ID_DOC. Their values
            ' have quotes doubled and dots turned into commas before entering the SQL as quoted
            ' text.
            For jk = 0 To DataGridView2.RowCount - 1
                If DataGridView2.Item(1, jk).Value = ID_DOC Then
                    descriz = DataGridView2.Item(5, jk).Value.ToString.Replace("'", "''")
                    fissarella = DataGridView2.Item(7, jk).Value.ToString.Replace("'", "''")
                    quantità = DataGridView2.Item(6, jk).Value.ToString.Replace("'", "''").Replace(".", ",")
                    prezzoUNI = DataGridView2.Item(10, jk).Value.ToString.Replace("'", "''").Replace(".", ",")
                    prezzoKG = DataGridView2.Item(10, jk).Value.ToString.Replace("'", "''").Replace(".", ",")
                    ' CDbl reads by the current culture. With a comma decimal separator, "22.00"
                    ' becomes "22,00", then 22, and AliqIVA is 0.22.
                    AliqIVA = CDbl(DataGridView2.Item(12, jk).Value.ToString.Replace("'", "''").Replace(".", ",")) / 100
                    ' The code comes from the first DataGridView3 row whose columns 1 and 2 match
                    ' the line's columns 1 and 3. When none matches, codice keeps the value set
                    ' for an earlier line.
                    For kj = 0 To DataGridView3.RowCount - 1
                        If DataGridView3.Item(1, kj).Value = DataGridView2.Item(1, jk).Value And DataGridView3.Item(2, kj).Value = DataGridView2.Item(3, jk).Value Then
                            codice = DataGridView3.Item(4, kj).Value.ToString.Replace("'", "''")
                            Exit For
                        End If
                    Next
                    ' Matching DataGridView16 rows are summed, with SC subtracted and MG added. SC
                    ' 5 and MG 2 give -3, and a total of -2.345 rounds to -2.35.
                    Dim scontoTOT As Double = 0
                    For kj = 0 To DataGridView16.RowCount - 1
                        If DataGridView16.Item(1, kj).Value = DataGridView2.Item(1, jk).Value And DataGridView16.Item(2, kj).Value = DataGridView2.Item(3, jk).Value Then
                            Select Case DataGridView16.Item(3, kj).Value
                                Case "SC"
                                    scontoTOT = scontoTOT - CDbl(DataGridView16.Item(5, kj).Value.ToString.Replace(".", ","))

                                Case "MG"
                                    scontoTOT = scontoTOT + CDbl(DataGridView16.Item(5, kj).Value.ToString.Replace(".", ","))

                            End Select

                        End If
                    Next

                    prez3 = Math.Round(scontoTOT, 2, MidpointRounding.AwayFromZero).ToString

                    ' By column order, Sconto receives prez3, the rounded adjustment, and Prez3
                    ' receives prezzoKG, which here equals the unit price from column 10.
                    strSQL = "INSERT INTO ContenutoFattura (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & idFattura & ",'" & descriz & "','" & fissarella & "','" & quantità & "','" & prezzoUNI & "','" & AliqIVA & "','" & prez3 & "','" & codice & "','" & prezzoKG & "')"

                    Dim objcom3 As OleDbCommand
                    objcom3 = New OleDbCommand(strSQL, objConnection)
                    Dim dadaiCat3 As OleDbDataAdapter
                    dadaiCat3 = objcom3.ExecuteScalar
                End If
            Next

            ' sconto becomes 1 once any DataGridView6 row matches ID_DOC, and only then is the
            ' total line written.
            Dim sconto As Integer = 0
            Dim scontoDOC As Double = 0

            For kj = 0 To DataGridView6.RowCount - 1
                If DataGridView6.Item(1, kj).Value = ID_DOC Then
                    Select Case DataGridView6.Item(2, kj).Value
                        Case "SC"
                            scontoDOC = scontoDOC - CDbl(DataGridView6.Item(4, kj).Value.ToString.Replace(".", ","))

                        Case "MG"
                            scontoDOC = scontoDOC + CDbl(DataGridView6.Item(4, kj).Value.ToString.Replace(".", ","))

                    End Select
                    sconto = 1
                End If
                ' This runs on every pass, matching or not, so after the loop prezzoUNI holds the
                ' rounded total of the matching rows. For SC 10 and MG 4 it is "-6".
                prezzoUNI = Math.Round(scontoDOC, 2, MidpointRounding.AwayFromZero).ToString.Replace(".", ",")
            Next

            ' The document adjustment is one line with quantity 1, unit "n", zero rate and no
            ' code. The total is used both as unit price and as Prez3.
            If sconto = 1 Then
                prez3 = "0"
                descriz = "Sconto/Maggiorazione Totale"
                fissarella = "n"
                quantità = "1"
                codice = ""
                prezzoKG = prezzoUNI
                AliqIVA = 0

                strSQL = "INSERT INTO ContenutoFattura (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & idFattura & ",'" & descriz & "','" & fissarella & "','" & quantità & "','" & prezzoUNI & "','" & AliqIVA & "','" & prez3 & "','" & codice & "','" & prezzoKG & "')"

                Dim objcom6 As OleDbCommand
                objcom6 = New OleDbCommand(strSQL, objConnection)
                Dim dadaiCat6 As OleDbDataAdapter
                dadaiCat6 = objcom6.ExecuteScalar
            End If

            ' Each matching DataGridView5 row adds its own line. Column 2 follows "Cassa Previd. -
            ' " in the description, column 3 is both price and Prez3, and column 4 divided by 100
            ' is the rate.
            For kj = 0 To DataGridView5.RowCount - 1
                If DataGridView5.Item(1, kj).Value = ID_DOC Then

                    prez3 = "0"
                    codice = ""
                    descriz = "Cassa Previd. - " & DataGridView5.Item(2, kj).Value.ToString.Replace("'", "''")
                    fissarella = "n"
                    quantità = "1"
                    prezzoUNI = DataGridView5.Item(3, kj).Value.ToString.Replace("'", "''").Replace(".", ",")
                    prezzoKG = DataGridView5.Item(3, kj).Value.ToString.Replace("'", "''").Replace(".", ",")
                    AliqIVA = CDbl(DataGridView5.Item(4, kj).Value.ToString.Replace("'", "''").Replace(".", ",")) / 100

                    strSQL = "INSERT INTO ContenutoFattura (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & idFattura & ",'" & descriz & "','" & fissarella & "','" & quantità & "','" & prezzoUNI & "','" & AliqIVA & "','" & prez3 & "','" & codice & "','" & prezzoKG & "')"

                    Dim objcom4 As OleDbCommand
                    objcom4 = New OleDbCommand(strSQL, objConnection)
                    Dim dadaiCat4 As OleDbDataAdapter
                    dadaiCat4 = objcom4.ExecuteScalar
                End If
            Next

            ' N_DOC was read from column 5, so AAA is that number written twice: 12 gives "1212".
            Dim AAA As String = N_DOC & DataGridView1.Item(5, i).Value
            ' CampoA1 ties the text to the invoice ID found above.
            strSQL = "INSERT INTO Table01 (CampoA1,CampoA2) VALUES ('" & idFattura & "','" & AAA & "')"
            Dim objcom5 As OleDbCommand
            objcom5 = New OleDbCommand(strSQL, objConnection)
            Dim dadaiCat5 As OleDbDataAdapter
            dadaiCat5 = objcom5.ExecuteScalar

            'Inserimento operazione
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            Dim testo As String = My.Forms.Principale.TextBox6.Text
            testo = testo.Replace("'", "''")

            ' Ora has no zero padding, so 9:05 is stored as "9:5". The one ? fills Testo with the
            ' message, while Utente gets the quote-doubled text of Principale.TextBox6.
            strSQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "',?,'" & testo & "');"
            Dim objcom01 As OleDbCommand
            objcom01 = New OleDbCommand(strSQL, objConnection)
            ' The date in the message is column 3's value, while day, month and year above come
            ' from column 4.
            objcom01.Parameters.AddWithValue("?", "Emessa la Fattura Elettronica N°" & N_DOC & " del " & DataGridView1.Item(3, i).Value)
            Dim dadaiCat01 As OleDbDataAdapter
            dadaiCat01 = objcom01.ExecuteScalar
            ' Closing here means the next row reopens the connection at the top of the loop.
            If objConnection.State = ConnectionState.Open Then objConnection.Close()

        Next
        Finally
        ' This is also reached when any statement throws, which ends the loop, so documents after
        ' the failing one are not processed.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End Try
    End Sub

End Class
