' Fills the invoice form with numbers, lookup lists and sender data read over OleDb. It creates
' TabProgressivo if missing, proposes the next document number (TextBox57) and sending progressive
' (TextBox75, TextBox4), fills the country, document type, tax regime and VAT combos, and loads
' the IBAN and the sender header. Each database method opens objConnection or objConnectionFTPA
' only if it is closed, and closes it at the end, so no connection stays open between calls. The
' numbering methods exit at once when FatturaCaricata is 1, keeping a loaded invoice's values. The
' selection handlers copy codes into text boxes and then call VisualizzazioneXML.
Partial Public Class FatturePAFast
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A count query on TabProgressivo serves as an existence probe: if it throws for any reason,
    ''' the catch tries to create the table with an autonumber primary key and an int Progressivo
    ''' column.
    ''' </summary>
    Private Sub TabProgressivo()
        'Creo la tabella Progressivo se non è presente   
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Try

            Dim sqlStr As String = "SELECT Count(*) FROM TabProgressivo"
            Dim objCommand As New OleDb.OleDbCommand(sqlStr, objConnection)
            Dim objReader As OleDb.OleDbDataReader
            objReader = objCommand.ExecuteReader
            objReader.Read()
            ' The count is only read to force the query to run; its value is not used.
            Dim CountNum As Integer = objReader(0)
            objReader.Close()

        Catch ex As Exception
            Dim sqlStr As String = "Create Table TabProgressivo (ID counter primary key,Progressivo int)"
            Dim objCommand3 As New OleDb.OleDbCommand(sqlStr, objConnection)
            Dim da3 As OleDb.OleDbDataAdapter
            ' ExecuteScalar only runs the CREATE TABLE statement, and the result assigned to da3
            ' is not read afterwards.
            da3 = objCommand3.ExecuteScalar

        End Try

        ' The connection is closed on both paths, whether the table already existed or was just
        ' created.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

    ''' <summary>
    ''' Proposes the next document number in TextBox57, using the highest Numero for the chosen year
    ''' in the table named DocFtPA plus TipoTrasmissione, so each transmission type keeps its own
    ''' numbering.
    ''' </summary>
    Private Sub DocumentoAttuale()

        If FatturaCaricata = 1 Then
            Exit Sub
        End If

        Dim SubNum As String = ""
        Dim SubNum1 As String = ""
        Dim SubNum2 As String = ""

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' The table name is built by concatenation, so TipoTrasmissione must hold a valid suffix
        ' before this runs, or the query fails with no catch around it.
        Dim sqlStr As String = "SELECT Count(*) FROM DocFtPA" + TipoTrasmissione
        Dim objCommand As New OleDb.OleDbCommand(sqlStr, objConnection)
        Dim objReader As OleDb.OleDbDataReader
        objReader = objCommand.ExecuteReader
        objReader.Read()
        Dim CountNum As Integer = objReader(0)
        objReader.Close()

        If CountNum > 0 Then

            ' A typed year in TextBox147 is bound as a parameter; otherwise the current year is
            ' written into the SQL as a number.
            If TextBox147.Text <> "" Then
                sqlStr = "SELECT MAX(Numero) FROM DocFtPA" + TipoTrasmissione + " WHERE Anno=?"
            Else
                sqlStr = "SELECT MAX(Numero) FROM DocFtPA" + TipoTrasmissione + " WHERE Anno=" & DateTime.Today.Year
            End If

            Dim objCommand2 As New OleDb.OleDbCommand(sqlStr, objConnection)
            If TextBox147.Text <> "" Then
                objCommand2.Parameters.AddWithValue("?", TextBox147.Text)
            End If
            Dim objReader2 As OleDb.OleDbDataReader
            objReader2 = objCommand2.ExecuteReader
            objReader2.Read()

            Try
                ' If reading or converting the maximum fails (for example, when no row matches the
                ' year), the catch falls back to 0001.
                Dim Num As Integer = Int(objReader2(0) + 1)

                ' The three checks pad to four digits: Num 7 gets three zeros ("0007"), 42 gets
                ' two ("0042"), 305 one ("0305"), while 1000 or more gets none, so 12345 stays
                ' "12345".
                If Num < 1000 Then
                    SubNum = "0"
                End If
                If Num < 100 Then
                    SubNum1 = "0"
                End If
                If Num < 10 Then
                    SubNum2 = "0"
                End If
                TextBox57.Text = SubNum & SubNum1 & SubNum2 & Num.ToString

            Catch ex As Exception

                TextBox57.Text = "0001"

            End Try

        Else
            ' An empty table starts numbering at 0001.
            TextBox57.Text = "0001"

        End If

        ' The year box is filled only after the query, so the first call filters on the current
        ' year in the SQL and later calls use the box.
        If TextBox147.Text = "" Then
            TextBox147.Text = DateTime.Today.Year.ToString
        End If


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

    ''' <summary>
    ''' For a new invoice (NewNum = 0), this sets TextBox75 to one more than the highest numero in
    ''' the PA12 and PR12 tables for the year and the Numerazione in TextBox1. It also builds
    ''' TextBox4 from a count of saved invoices whose ProgressivoInvio contains the DatiFatture
    ''' suffix. Otherwise TextBox75 takes NewNum.
    ''' </summary>
    Private Sub numerofattura()

        'Codice che blocca l'aggiornamento per modifica fattura carica
        If FatturaCaricata = 1 Then
            Exit Sub
        End If

        Dim SubNum As String = ""
        Dim SubNum1 As String = ""
        Dim SubNum2 As String = ""

        'questa procedura deve essere eseguita solo se la fattura è nuova (NewNum=0), quando cioè NON è prevista la possibilità di cambiare progr. invio modificando il num.documento-fattura
        If NewNum = 0 Then
            Dim myYear As String = DateTime.Today.Year()

            ' The year comes from the first four characters of TextBox74 only when that box holds
            ' something other than the "AAAA-MM-GG" placeholder, so it must start with a
            ' four-digit year.
            If TextBox74.Text <> "" And TextBox74.Text <> "AAAA-MM-GG" Then
                myYear = TextBox74.Text.Substring(0, 4)
            End If

            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            'Calcolo il numero progressivo invio in base ai documenti emessi nell'anno 
            'Effettuo le Query per tutte le fatture in cerco di N Documento e Anno corrispondente
            Dim sqlStr As String = "SELECT count(*) FROM FattureElettronichePA12 WHERE Anno=? AND Numerazione=?"
            Dim objCommand2 As New OleDb.OleDbCommand(sqlStr, objConnection)
            objCommand2.Parameters.AddWithValue("?", myYear)
            objCommand2.Parameters.AddWithValue("?", TextBox1.Text)
            Dim objReader2 As OleDb.OleDbDataReader
            objReader2 = objCommand2.ExecuteReader
            objReader2.Read()
            Dim RecordsPA12 As Integer = objReader2(0)
            objReader2.Close()
            Dim NumAnno As Integer

            ' Counting first means MAX is not read when no rows match; NumAnno is then 0.
            If RecordsPA12 = 0 Then
                NumAnno = RecordsPA12
            Else
                sqlStr = "SELECT max(numero) FROM FattureElettronichePA12 WHERE Anno=? AND Numerazione=?"
                Dim objCommand4 As New OleDb.OleDbCommand(sqlStr, objConnection)
                objCommand4.Parameters.AddWithValue("?", myYear)
                objCommand4.Parameters.AddWithValue("?", TextBox1.Text)
                Dim objReader4 As OleDb.OleDbDataReader
                objReader4 = objCommand4.ExecuteReader
                objReader4.Read()
                NumAnno = objReader4(0)
                objReader4.Close()
            End If

            sqlStr = "SELECT count(*) FROM FattureElettronichePR12 WHERE Anno=? AND Numerazione=?"
            Dim objCommand3 As New OleDb.OleDbCommand(sqlStr, objConnection)
            objCommand3.Parameters.AddWithValue("?", myYear)
            objCommand3.Parameters.AddWithValue("?", TextBox1.Text)
            Dim objReader3 As OleDb.OleDbDataReader
            objReader3 = objCommand3.ExecuteReader
            objReader3.Read()
            Dim RecordsPR12 As Integer = objReader3(0)
            objReader3.Close()
            Dim NumAnnoPR As Integer

            ' Same guard for the PR12 table: no matching rows gives NumAnnoPR 0.
            If RecordsPR12 = 0 Then
                NumAnnoPR = RecordsPR12
            Else
                sqlStr = "SELECT max(numero) FROM FattureElettronichePR12 WHERE Anno=? AND Numerazione=?"
                Dim objCommand5 As New OleDb.OleDbCommand(sqlStr, objConnection)
                objCommand5.Parameters.AddWithValue("?", myYear)
                objCommand5.Parameters.AddWithValue("?", TextBox1.Text)
                Dim objReader5 As OleDb.OleDbDataReader
                objReader5 = objCommand5.ExecuteReader
                objReader5.Read()
                NumAnnoPR = objReader5(0)
                objReader5.Close()
            End If

            'Trovato max il numero porve progressivo invio devo memorizzarlo e riscriverlo nella casella testo
            Dim maxProt As Integer = NumAnno
            ' The larger of the two maxima wins: PA max 12 and PR max 15 give "16" in TextBox75,
            ' and both tables empty give "1".
            If NumAnnoPR > maxProt Then
                maxProt = NumAnnoPR
            End If
            TextBox75.Text = maxProt + 1

            Dim CampoProtocollo As Integer = 0

            'inizio partendo dalle frestate la progressione anziche' dal documento.
            sqlStr = "Select count(*) FROM DatiFatture"

            Dim objCommand As New OleDb.OleDbCommand(sqlStr, objConnection)
            Dim objReader As OleDb.OleDbDataReader
            objReader = objCommand.ExecuteReader
            objReader.Read()
            Dim CountNum As String = objReader(0)
            objReader.Close()
            'se la memoria e' vuota non ha senso effetuare una query dal vuoto
            Dim Suffisso As String = ""

            ' Suffisso is taken from column 17 of the first DatiFatture row; when that table is
            ' empty it stays "", and the LIKE pattern below becomes "%%", which matches every
            ' non-null ProgressivoInvio.
            If CountNum > 0 Then
                sqlStr = "Select * FROM DatiFatture"
                Dim objCommand9 As New OleDb.OleDbCommand(sqlStr, objConnection)
                Dim objReader9 As OleDb.OleDbDataReader
                objReader9 = objCommand9.ExecuteReader
                objReader9.Read()
                Suffisso = objReader9.Item(17).ToString
                objReader9.Close()
            End If

            'deve patire da 0001 per ogni nuovo codice

            'prima
            sqlStr = "SELECT count(*) FROM FattureElettronichePA12 INNER JOIN FattureElettronichePA12IntestazioneSalvaDT ON FattureElettronichePA12.ID=FattureElettronichePA12IntestazioneSalvaDT.IDFattura WHERE ProgressivoInvio LIKE ?"

            ' The inner join counts only invoices that have a saved header row, where
            ' ProgressivoInvio is stored.
            Dim objCommand6 As New OleDb.OleDbCommand(sqlStr, objConnection)
            objCommand6.Parameters.AddWithValue("?", "%" & Suffisso & "%")
            Dim objReader6 As OleDb.OleDbDataReader
            objReader6 = objCommand6.ExecuteReader
            objReader6.Read()
            Dim RecordsIVAPA As Integer = objReader6(0)
            objReader6.Close()

            'dopo
            sqlStr = "SELECT count(*) FROM FattureElettronichePR12 INNER JOIN FattureElettronichePR12IntestazioneSalvaDT ON FattureElettronichePR12.ID=FattureElettronichePR12IntestazioneSalvaDT.IDFattura WHERE ProgressivoInvio LIKE ?"

            Dim objCommand7 As New OleDb.OleDbCommand(sqlStr, objConnection)
            objCommand7.Parameters.AddWithValue("?", "%" & Suffisso & "%")
            Dim objReader7 As OleDb.OleDbDataReader
            objReader7 = objCommand7.ExecuteReader
            objReader7.Read()
            Dim RecordsIVAPR As Integer = objReader7(0)
            objReader7.Close()

            ' Saved sends in both tables are summed and then incremented: 3 in PA12 and 4 in PR12
            ' give 8.
            CampoProtocollo = RecordsIVAPA + RecordsIVAPR + 1

            SubNum = "0"
            SubNum1 = "0"
            SubNum2 = "0"
            Dim SubNum3 As String = "0"
            Dim SubNum4 As String = ""

            ' The four checks pad to five digits: 8 becomes "00008", 123 becomes "00123", and
            ' 12345 or more gets no zeros.
            If CampoProtocollo > 9 Then
                SubNum3 = ""
            End If
            If CampoProtocollo > 99 Then
                SubNum2 = ""
            End If
            If CampoProtocollo > 999 Then
                SubNum1 = ""
            End If
            If CampoProtocollo > 9999 Then
                SubNum = ""
            End If

            TextBox4.Text = SubNum & SubNum1 & SubNum2 & SubNum3 & CampoProtocollo

        Else
            ' A loaded or renumbered invoice keeps NewNum as its progressive, and TextBox4 is not
            ' rebuilt in this branch.
            TextBox75.Text = NewNum
        End If

        ' When column 17 of DatiFatture is not blank, TextBox4 keeps characters 1 to 4 and appends
        ' the suffix: "00008" with suffix "AB" becomes "0008AB". If TextBox4 is shorter than five
        ' characters, Substring throws and the empty catch leaves it unchanged.
        Try
            Dim sqlStr As String = "Select count(*) FROM DatiFatture"
            Dim objCommand9 As New OleDb.OleDbCommand(sqlStr, objConnection)
            Dim objReader9 As OleDb.OleDbDataReader
            objReader9 = objCommand9.ExecuteReader
            objReader9.Read()

            Dim CountNum As String = objReader9(0)
            objReader9.Close()

            'se la memoria e' vuota non ha senso effetuare una query dal vuoto
            If CountNum > 0 Then
                sqlStr = "Select * FROM DatiFatture"

                Dim objCommand10 As New OleDb.OleDbCommand(sqlStr, objConnection)
                Dim objReader10 As OleDb.OleDbDataReader
                objReader10 = objCommand10.ExecuteReader
                objReader10.Read()

                If objReader10.Item(17).ToString.Replace(" ", "") <> "" Then
                    TextBox4.Text = TextBox4.Text.Substring(1, 4) + objReader10.Item(17).ToString
                End If

                objReader10.Close()
            End If
        Catch ex As Exception

        End Try

        ' Closes the connection whichever branch ran.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

    ''' <summary>
    ''' Both VAT combos get the same four entries, in order, from the IVA1 to IVA4 text of
    ''' Principale.
    ''' </summary>
    Private Sub riempiiva()

        ComboBox4.Items.Clear()
        ComboBox4.Items.Add(Principale.IVA1.Text)
        ComboBox4.Items.Add(Principale.IVA2.Text)
        ComboBox4.Items.Add(Principale.IVA3.Text)
        ComboBox4.Items.Add(Principale.IVA4.Text)
        ' With the caret at 0, SelectionStart plus 3 selects index 3, the IVA4 entry.
        ComboBox4.SelectedIndex = ComboBox4.SelectionStart + 3

        ComboBox5.Items.Clear()
        ComboBox5.Items.Add(Principale.IVA1.Text)
        ComboBox5.Items.Add(Principale.IVA2.Text)
        ComboBox5.Items.Add(Principale.IVA3.Text)
        ComboBox5.Items.Add(Principale.IVA4.Text)
        ComboBox5.SelectedIndex = ComboBox5.SelectionStart + 3

    End Sub

    ''' <summary>
    ''' Loads the country codes from ISO31661ALPHA2 into both country combos, then preselects IT in
    ''' each.
    ''' </summary>
    Private Sub RiempiComboIDPaese()

        If objConnectionFTPA.State = ConnectionState.Closed Then
            objConnectionFTPA.Open()
        End If

        Dim sqlStr As String = "SELECT count(*) FROM ISO31661ALPHA2"
        Dim objCommand As New OleDb.OleDbCommand(sqlStr, objConnectionFTPA)
        Dim objReader As OleDb.OleDbDataReader
        objReader = objCommand.ExecuteReader
        objReader.Read()
        Dim conta As Integer = objReader(0)
        objReader.Close()

        ' The count both skips an empty table and sets how many rows the loop reads.
        If conta > 0 Then 'Se la tabella non è vuota
            sqlStr = "SELECT codice FROM ISO31661ALPHA2"
            Dim objCommand1 As New OleDb.OleDbCommand(sqlStr, objConnectionFTPA)
            Dim objReader1 As OleDb.OleDbDataReader
            objReader1 = objCommand1.ExecuteReader

            ' Each row read is added to both combos, so they list the same codes in the same
            ' order.
            For i As Integer = 0 To conta - 1
                objReader1.Read()
                ComboBox1.Items.Add(objReader1(0).ToString)
                ComboBox7.Items.Add(objReader1(0).ToString)
            Next
            objReader1.Close()

        End If

        If objConnectionFTPA.State = ConnectionState.Open Then
            objConnectionFTPA.Close()
        End If

        ' These assignments run after the connection is closed. They raise the
        ' SelectedIndexChanged handlers, which call RicavaPaese, and that method reopens
        ' objConnectionFTPA itself.
        ComboBox1.SelectedItem = "IT"
        ComboBox7.SelectedItem = "IT"

    End Sub

    'Quando viene mutato Paese (ComboBox1_SelectedIndexChanged) salvo il nuovo stringa 
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' The chosen code is kept in VARCombobox1, its country name goes into TextBox2, and the
        ' XML view is rebuilt.
        VARCombobox1 = ComboBox1.Text
        TextBox2.Text = RicavaPaese(ComboBox1.Text)
        VisualizzazioneXML()
    End Sub

    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        ' Same flow for the second country combo, writing to VARCombobox7 and TextBox58.
        VARCombobox7 = ComboBox7.Text
        TextBox58.Text = RicavaPaese(ComboBox7.Text)
        VisualizzazioneXML()
    End Sub

    ''' <summary>
    ''' Returns the stato value for an ISO code, or "" when the code is not in the table. No return
    ''' type is declared, so callers receive an Object holding a String.
    ''' </summary>
    Public Function RicavaPaese(ByVal codice As String)

        Dim Nazione As String = ""

        If objConnectionFTPA.State = ConnectionState.Closed Then
            objConnectionFTPA.Open()
        End If

        Dim sqlStr As String = "SELECT count(*) FROM ISO31661ALPHA2 WHERE codice=?"
        Dim objCommand As New OleDb.OleDbCommand(sqlStr, objConnectionFTPA)
        ' Doubled single quotes in the code are collapsed to one before binding, and the same
        ' value is bound again for the second query.
        objCommand.Parameters.AddWithValue("?", codice.Replace("''", "'"))
        Dim objReader As OleDb.OleDbDataReader
        objReader = objCommand.ExecuteReader
        objReader.Read()

        Dim conta As Integer = objReader(0)
        objReader.Close()

        ' The count guard means the reader is read only when a matching row exists, so an unknown
        ' code yields "".
        If conta > 0 Then 'Se la tabella non è vuota
            sqlStr = "SELECT stato FROM ISO31661ALPHA2 WHERE codice=?"
            Dim objCommand1 As New OleDb.OleDbCommand(sqlStr, objConnectionFTPA)
            objCommand1.Parameters.AddWithValue("?", codice.Replace("''", "'"))
            Dim objReader1 As OleDb.OleDbDataReader
            objReader1 = objCommand1.ExecuteReader
            objReader1.Read()
            Nazione = objReader1(0).ToString
            objReader1.Close()
        End If


        If objConnectionFTPA.State = ConnectionState.Open Then
            objConnectionFTPA.Close()
        End If

        Return Nazione

    End Function

    ''' <summary>
    ''' The six entries must stay in this order, because ComboBox9_SelectedIndexChanged turns the
    ''' position into the TD code.
    ''' </summary>
    Private Sub RiempiTipoDocumento()

        ComboBox9.Items.Clear()
        ComboBox9.Items.Add("Fattura")
        ComboBox9.Items.Add("Acconto/Anticipo su Fattura")
        ComboBox9.Items.Add("Acconto/Anticipo su Parcella")
        ComboBox9.Items.Add("Nota di Credito")
        ComboBox9.Items.Add("Nota di Debito")
        ComboBox9.Items.Add("Parcella")
        ' With the caret at 0, this selects index 0, "Fattura", which raises the handler and sets
        ' TD01.
        ComboBox9.SelectedIndex = ComboBox9.SelectionStart

    End Sub

    Private Sub ComboBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox9.KeyPress
        ' List only, so the position below always names one of the six types.
        e.Handled = True
    End Sub

    Private Sub ComboBox9_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged
        ' Positions 0 to 5 are TD01 to TD06, the order CaricaDocumento maps back.
        If ComboBox9.SelectedIndex >= 0 Then
            ' For example, "Nota di Credito" at index 3 gives "TD0" and 4, so "TD04". When the
            ' list is cleared the index is -1, the previous code is kept, and the XML view is
            ' still refreshed.
            CodTipoDocumento = "TD0" & (ComboBox9.SelectedIndex + 1).ToString
        End If
        VisualizzazioneXML()
    End Sub

    ''' <summary>
    ''' Each entry starts with its four-character code, which the selection handler cuts out. RF18
    ''' is the default.
    ''' </summary>
    Private Sub RiempiComboboxRegimeFiscale()
        ComboBox61.Items.Clear()
        ComboBox61.Items.Add("RF01 Ordinario")
        ComboBox61.Items.Add("RF02 Contribuenti minimi")
        ComboBox61.Items.Add("RF03 Nuove iniziative produttive")
        ComboBox61.Items.Add("RF04 Agricoltura e attività connesse e pesca")
        ComboBox61.Items.Add("RF05 Vendita sali e tabacchi")
        ComboBox61.Items.Add("RF06 Commercio fiammiferi")
        ComboBox61.Items.Add("RF07 Editoria")
        ComboBox61.Items.Add("RF08 Gestione servizi telefonia pubblica")
        ComboBox61.Items.Add("RF09 Rivendita documenti di trasporto pubblico e di sosta")
        ComboBox61.Items.Add("RF10 Intrattenimenti, giochi e altre attività di cui alla tariffa allegata al DPR 640/72")
        ComboBox61.Items.Add("RF11 Agenzie viaggi e turismo")
        ComboBox61.Items.Add("RF12 Agriturismo")
        ComboBox61.Items.Add("RF13 Vendite a domicilio")
        ComboBox61.Items.Add("RF14 Rivendita beni usati, oggetti d’arte, d’antiquariato o da collezione")
        ComboBox61.Items.Add("RF15 Agenzie di vendite all’asta di oggetti d’arte, antiquariato o da collezione")
        ComboBox61.Items.Add("RF16 IVA per cassa P.A.")
        ComboBox61.Items.Add("RF17 IVA per cassa")
        ComboBox61.Items.Add("RF18 Altro")
        ComboBox61.Items.Add("RF19 Regime forfettario")
        ComboBox61.SelectedItem = "RF18 Altro"
    End Sub

    Private Sub ComboBox61_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox61.SelectedIndexChanged
        Try
            ' The code is the first four characters, so "RF19 Regime forfettario" gives "RF19".
            ' Text shorter than four characters makes Substring throw, and the catch clears
            ' TextBox22.
            TextBox22.Text = ComboBox61.Text.Substring(0, 4)
        Catch ex As Exception
            TextBox22.Text = ""
        End Try

        VisualizzazioneXML()

    End Sub

    ''' <summary>
    ''' Puts column 1 of the TabIBAN row with the highest ID into TextBox196. When the table is
    ''' empty, Read finds no row, accessing Item throws, and the catch clears the box.
    ''' </summary>
    Private Sub CaricaIBAN()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Try
            Dim sqlStr As String = "SELECT * FROM TabIBAN Order By ID Desc"
            Dim objCommand As New OleDb.OleDbCommand(sqlStr, objConnection)
            Dim objReader As OleDb.OleDbDataReader
            objReader = objCommand.ExecuteReader
            objReader.Read()

            ' CaricaIntestazione also writes TextBox196, from column 3 of FtPAIntestazioneCP, so
            ' whichever method runs later decides the shown value.
            TextBox196.Text = objReader.Item(1)

            objReader.Close()

        Catch ex As Exception
            TextBox196.Text = ""

        End Try

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

    'Intestatario & Trasmittente
    Private Sub CaricaIntestazione()

        ' The five mandatory fields start red and are recolored by content at the end of the
        ' method.
        TextBox23.BackColor = Color.Red
        TextBox14.BackColor = Color.Red
        TextBox25.BackColor = Color.Red
        TextBox26.BackColor = Color.Red
        TextBox27.BackColor = Color.Red

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Try

            'Caricamento da Intestazione Cliente Padre ''Dati Trasmissione''
            Dim sqlStr As String = "SELECT count(*) FROM FtPAIntestazioneCP"
            Dim objCommand As New OleDb.OleDbCommand(sqlStr, objConnection)
            Dim objReader As OleDb.OleDbDataReader
            objReader = objCommand.ExecuteReader
            objReader.Read()

            Dim Num As Integer = objReader(0)
            objReader.Close()

            ' The first FtPAIntestazioneCP row is the preferred source, and IntestatarioDaInserire
            ' = 0 records that it was found. Otherwise the first DatiFatture row is used, and when
            ' both tables are empty IntestatarioDaInserire becomes 1 and the fields keep their
            ' current text.
            If Num > 0 Then
                sqlStr = "SELECT * FROM FtPAIntestazioneCP"
                Dim objCommand1 As New OleDb.OleDbCommand(sqlStr, objConnection)
                Dim objReader1 As OleDb.OleDbDataReader
                objReader1 = objCommand1.ExecuteReader
                objReader1.Read()

                'FatturaPa->Dati Trasmissione-> Cedente Trasmittente
                ComboBox1.SelectedItem = objReader1.Item(1).ToString

                TextBox3.Text = objReader1.Item(2).ToString 'Codice Fiscale
                TextBox196.Text = objReader1.Item(3).ToString
                TextBox13.Text = objReader1.Item(5).ToString 'Denominazione
                ComboBox61.SelectedItem = objReader1.Item(14).ToString 'Regime Fiscale

                ' TrimEnd strips trailing spaces and NUL characters, so fixed-width padding does
                ' not count as content in the red/white check.
                TextBox23.Text = objReader1.Item(15).ToString.TrimEnd(" "c, ChrW(0)) 'Email
                TextBox24.Text = objReader1.Item(16).ToString.TrimEnd(" "c, ChrW(0)) 'Indirizzo
                TextBox25.Text = objReader1.Item(17).ToString.TrimEnd(" "c, ChrW(0)) 'Civico 
                TextBox26.Text = objReader1.Item(18).ToString.TrimEnd(" "c, ChrW(0)) 'CAP
                TextBox27.Text = objReader1.Item(19).ToString.TrimEnd(" "c, ChrW(0)) 'Comune
                TextBox11.Text = objReader1.Item(28).ToString 'Nazione             

                TextBox12.Text = objReader1.Item(39).ToString 'Ordine Professionale
                ComboBox8.SelectedItem = objReader1.Item(35).ToString 'Albo

                TextBox7.Text = "IT"

                objReader1.Close()
                IntestatarioDaInserire = 0 'Presente Cliente

            Else

                Dim sqlStr1 As String = "Select count(*) FROM DatiFatture"
                Dim objCommand4 As New OleDb.OleDbCommand(sqlStr1, objConnection)
                Dim objReader4 As OleDb.OleDbDataReader
                objReader4 = objCommand4.ExecuteReader
                objReader4.Read()

                Dim CountNum As String = objReader4(0)
                objReader4.Close()

                'se la memoria e' vuota non ha senso effetuare una query dal vuoto
                If CountNum > 0 Then

                    sqlStr1 = "Select * FROM DatiFatture"
                    Dim objCommand5 As New OleDb.OleDbCommand(sqlStr1, objConnection)
                    Dim objReader5 As OleDb.OleDbDataReader
                    objReader5 = objCommand5.ExecuteReader
                    objReader5.Read()

                    TextBox13.Text = objReader5.Item(1).ToString
                    ' The denomination is cut to its first 80 characters.
                    If TextBox13.Text.Length > 80 Then
                        TextBox13.Text = TextBox13.Text.Substring(0, 80)
                    End If

                    ' SelectedText replaces the selected text in the combo's edit area; unlike
                    ' SelectedItem, it does not pick a list entry by value.
                    ComboBox61.SelectedText = "RF18 Altro"
                    TextBox3.Text = objReader5.Item(7).ToString.TrimEnd(" "c, ChrW(0)) ' Codice Fiscale
                    TextBox14.Text = objReader5.Item(8).ToString.TrimEnd(" "c, ChrW(0)) ' Corispondente Codice Fiscale
                    TextBox23.Text = objReader5.Item(2).ToString.TrimEnd(" "c, ChrW(0)) ' Email
                    TextBox24.Text = objReader5.Item(3).ToString.TrimEnd(" "c, ChrW(0)) ' Indirizzo
                    TextBox25.Text = objReader5.Item(4).ToString.TrimEnd(" "c, ChrW(0)) ' N.Civico
                    ' With column 13 empty, a town written as "Milano (MI)" is split into "Milano"
                    ' and "MI", dropping the parentheses. Without both parentheses, column 5 is
                    ' the town and column 12 the province.
                    If objReader5.Item(13).ToString = "" Then
                        If objReader5.Item(5).ToString.Contains("(") And objReader5.Item(5).ToString.Contains(")") Then
                            ' For "Milano (MI)", IndexOf("(") is 7, so the town is characters 0 to
                            ' 6, "Milano " trimmed to "Milano". The province is the rest, "(MI)",
                            ' with the parentheses and spaces trimmed off.
                            TextBox26.Text = objReader5.Item(5).ToString.Substring(0, objReader5.Item(5).ToString.IndexOf("(")).TrimEnd(" "c, ChrW(0)) 'Comune                        
                            TextBox27.Text = objReader5.Item(5).ToString.Substring(objReader5.Item(5).ToString.IndexOf("("), objReader5.Item(5).ToString.Length - objReader5.Item(5).ToString.IndexOf("(")).Trim("("c, ")"c, " "c, ChrW(0)) 'Provincia
                        Else
                            TextBox26.Text = objReader5.Item(5).ToString.TrimEnd(" "c, ChrW(0)) 'Comune
                            TextBox27.Text = objReader5.Item(12).ToString.TrimEnd(" "c, ChrW(0)) 'Provincia
                        End If

                    Else
                        TextBox26.Text = objReader5.Item(13).ToString.TrimEnd(" "c, ChrW(0)) 'Comune
                        TextBox27.Text = objReader5.Item(12).ToString.TrimEnd(" "c, ChrW(0)) 'Provincia
                    End If

                    ' Nazione, Ordine Professionale and Albo come from columns 14 to 16 of
                    ' DatiFatture, where the header table uses 28, 39 and 35.
                    TextBox11.Text = objReader5.Item(14).ToString ' Nazione
                    TextBox12.Text = objReader5.Item(15).ToString 'Ordine Professionale
                    ComboBox8.SelectedItem = objReader5.Item(16).ToString ' albo

                Else

                    IntestatarioDaInserire = 1 'Intestazione non trovata
                End If

            End If

            ' On success the connection is closed here; on an exception, the catch below runs
            ' instead.
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

        Catch ex As Exception

            ' A failure clears these seven fields; TextBox14 is not cleared and keeps its previous
            ' text.
            TextBox13.Text = ""
            TextBox23.Text = ""
            TextBox24.Text = ""
            TextBox3.Text = ""
            TextBox25.Text = ""
            TextBox26.Text = ""
            TextBox27.Text = ""

        End Try

        ' Runs the same suffix step as numerofattura, so after loading, TextBox4 also carries the
        ' DatiFatture column 17 suffix. The empty catch ignores any failure.
        Try

            Dim sqlStr1 As String = "Select count(*) FROM DatiFatture"
            Dim objCommand4 As New OleDb.OleDbCommand(sqlStr1, objConnection)
            Dim objReader4 As OleDb.OleDbDataReader
            objReader4 = objCommand4.ExecuteReader
            objReader4.Read()

            Dim CountNum As String = objReader4(0)
            objReader4.Close()

            'se la memoria e' vuota non ha senso effetuare una query dal vuoto
            If CountNum > 0 Then
                sqlStr1 = "Select * FROM DatiFatture"
                Dim objCommand5 As New OleDb.OleDbCommand(sqlStr1, objConnection)
                Dim objReader5 As OleDb.OleDbDataReader
                objReader5 = objCommand5.ExecuteReader
                objReader5.Read()

                If objReader5.Item(17).ToString.Replace(" ", "") <> "" Then
                    TextBox4.Text = TextBox4.Text.Substring(1, 4) + objReader5.Item(17).ToString
                End If

                objReader5.Close()

            End If

        Catch ex As Exception

        End Try


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' Each mandatory field ends red when empty and white otherwise; TextBox24, the address, is
        ' loaded but not colored.
        If TextBox23.Text = "" Then
            TextBox23.BackColor = Color.Red
        Else
            TextBox23.BackColor = Color.White
        End If

        If TextBox14.Text = "" Then
            TextBox14.BackColor = Color.Red
        Else
            TextBox14.BackColor = Color.White
        End If

        If TextBox25.Text = "" Then
            TextBox25.BackColor = Color.Red
        Else
            TextBox25.BackColor = Color.White
        End If

        If TextBox26.Text = "" Then
            TextBox26.BackColor = Color.Red
        Else
            TextBox26.BackColor = Color.White
        End If

        If TextBox27.Text = "" Then
            TextBox27.BackColor = Color.Red
        Else
            TextBox27.BackColor = Color.White
        End If

    End Sub

End Class
