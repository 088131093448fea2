' Saves an electronic invoice document, identified by the number in TextBox57 and the year in
' TextBox147, through the shared OleDb connection objConnection. Button51 checks a flag on
' Principale, and SAVEDOCUMENTO then checks DocFtPAPR12 to tell a new document from an existing
' one. An existing document whose linked FattureElettronichePR12 row is marked Firmata='SI' is
' refused; otherwise, after the user confirms, DeleteALL clears it and the rows are rebuilt
' through emettifatturaNORMALE, SalvaDOC and SalvaFtPR. When Principale.TextBoxFOL is non-zero,
' the online path runs and the form closes before the local header is inserted. Each method opens
' objConnection if it is closed, so the methods can nest on the one connection.
Imports System.Data.OleDb
Partial Public Class FatturePR12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds a number of seconds; its handler converts it to Timer1's interval in milliseconds.
    ''' </summary>
    Friend WithEvents NumericUpDown4 As System.Windows.Forms.NumericUpDown
    ''' <summary>
    ''' Shown or hidden together with TabControl8 and Panel40 by ControllodocumentoAttivo.
    ''' </summary>
    Friend WithEvents Panel23 As System.Windows.Forms.Panel

    ''' <summary>
    ''' Marks as GENERATA='SI' every FattureElettronichePR12 row whose DOC equals the document ID
    ''' held in TextBox9.
    ''' </summary>
    Private Sub ImpostaFattureComeGenerateXML()
        ' The implicit conversion to Integer throws on empty or non-numeric text, before the
        ' connection is touched.
        Dim DOC As Integer = TextBox9.Text

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim SQL As String = "UPDATE FattureElettronichePR12 SET GENERATA='SI' WHERE DOC=" & DOC
        Dim myCommand As OleDbCommand = New OleDbCommand(SQL, objConnection)
        Dim dataReader As OleDbDataAdapter = myCommand.ExecuteScalar()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    Private Sub NumericUpDown4_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown4.ValueChanged

        Try
            ' Converts seconds to milliseconds, truncating with Int: 2.5 becomes 2500, and 2.5004
            ' gives 2500.4, which also becomes 2500.
            Timer1.Interval = Int(NumericUpDown4.Value * 1000)
        Catch ex As Exception
            ' Setting the interval throws when the result is zero, so a value of 0 falls back to
            ' 10000 ms (10 seconds).
            Timer1.Interval = 10000
        End Try

    End Sub

    Private Sub TextBox57_TextChanged(sender As Object, e As EventArgs) Handles TextBox57.TextChanged
        ControllodocumentoAttivo()
    End Sub

    ''' <summary>
    ''' The tab control and both panels appear only when number and year both have text, so clearing
    ''' either box hides all three. Both TextChanged handlers call this, so an edit to either box
    ''' re-checks the pair.
    ''' </summary>
    Private Sub ControllodocumentoAttivo()
        If TextBox57.Text <> "" And TextBox147.Text <> "" Then
            TabControl8.Visible = True
            Panel23.Visible = True
            Panel40.Visible = True
        Else
            TabControl8.Visible = False
            Panel23.Visible = False
            Panel40.Visible = False
        End If
    End Sub


    Private Sub TextBox147_TextChanged(sender As Object, e As EventArgs) Handles TextBox147.TextChanged
        ControllodocumentoAttivo()
    End Sub

    Private Sub Button51_Click(sender As Object, e As EventArgs) Handles Button51.Click
        ' Saving needs Principale.TextBox7 to read exactly "SI"; any other text shows the message
        ' and saves nothing.
        If Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
            Exit Sub
        End If
        ' RiempiGrigliaDocumenti still runs after SAVEDOCUMENTO returns early, for example when
        ' the user answers No or the document is signed.
        AggiornaVisulizzazioni2()
        SAVEDOCUMENTO()
        RiempiGrigliaDocumenti()
    End Sub

    ''' <summary>
    ''' Returns True only when the FattureElettronichePR12 row linked to this number and year has
    ''' Firmata equal to "SI". It first reads the ID from DocFtPAPR12 and then reads Firmata for DOC
    ''' equal to that ID. The caller must have opened the connection and made sure the DocFtPAPR12
    ''' row exists, because this first lookup sits outside the Try.
    ''' </summary>
    Function DocumentoFirmato()

        Dim DOC As Integer
        Dim SQL As String
        Dim myCommand As OleDbCommand
        Dim dataReader As OleDbDataReader

        SQL = "SELECT ID FROM DocFtPAPR12 WHERE Numero=? AND Anno=?"
        myCommand = New OleDbCommand(SQL, objConnection)
        ' OleDb binds ? placeholders by position, so the parameters must be added in the order
        ' Numero, then Anno; their names are ignored.
        myCommand.Parameters.AddWithValue("@Numero", CInt(TextBox57.Text))
        myCommand.Parameters.AddWithValue("@Anno", CInt(TextBox147.Text))
        dataReader = myCommand.ExecuteReader()
        dataReader.Read()
        DOC = dataReader(0)
        dataReader.Close()

        ' A missing FattureElettronichePR12 row, or a DBNull Firmata that can't convert to String,
        ' throws here and yields False. Only the first matching row is examined.
        Try
            SQL = "SELECT Firmata FROM FattureElettronichePR12 WHERE DOC=" & DOC
            Dim myCommand5 As OleDbCommand = New OleDbCommand(SQL, objConnection)
            Using dataReader5 As OleDbDataReader = myCommand5.ExecuteReader()
                dataReader5.Read()
                Dim Firmata As String = dataReader5(0)
                dataReader5.Close()
                If Firmata = "SI" Then
                    Return True
                Else
                    Return False
                End If
            End Using
        Catch ex As Exception
            Return False
        End Try

    End Function

    Private Sub SAVEDOCUMENTO()

        'Controllo se il documento è Stato FIRMATO
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim SQL As String
        Dim myCommand As OleDbCommand
        Dim dataReader As OleDbDataReader

        ' The count picks the branch: a value above zero means the document already exists and is
        ' being edited; zero means it is new.
        SQL = "SELECT Count(*) FROM DocFtPAPR12 WHERE Numero=? AND Anno=?"
        myCommand = New OleDbCommand(SQL, objConnection)
        myCommand.Parameters.AddWithValue("@Numero", CInt(TextBox57.Text))
        myCommand.Parameters.AddWithValue("@Anno", CInt(TextBox147.Text))
        dataReader = myCommand.ExecuteReader()
        dataReader.Read()
        Dim NumeroR As Integer = dataReader(0)
        dataReader.Close()
        If NumeroR > 0 Then
            ' A signed document is never rewritten; the method returns before asking anything.
            If DocumentoFirmato() = True Then
                MsgBox("Il Documento è già stato firmato!" & vbNewLine & "Impossibile Modificarlo!", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            ' Display message.
            If MsgBox("Salvare le modifiche del documento N°:" & TextBox57.Text & ", Anno:" & TextBox147.Text & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                ' Removes the existing header, each linked electronic invoice and its detail rows,
                ' so the rows saved afterwards replace the old ones rather than adding to them.
                DeleteALL(TextBox57.Text, TextBox147.Text)
                emettifatturaNORMALE()
                ' TextBoxFOL is compared numerically with 0, so its text must convert to a number.
                If Principale.TextBoxFOL.Text <> 0 Then UpFatturaOnLine()
                If Principale.TextBoxFOL.Text <> 0 Then
                    ' SbloccaFattureOnline is called only when ModFattura and DelFattura are both
                    ' hidden. In either case the form closes and the method returns before
                    ' SalvaDOC, so on this path the DocFtPAPR12 header deleted above is not
                    ' re-inserted here.
                    If ModFattura.Visible = False And DelFattura.Visible = False Then
                        SbloccaFattureOnline()
                    End If
                    Me.Close()
                    Exit Sub
                End If
                ' The header row is re-inserted before SalvaFtPR runs, giving one DocFtPAPR12 row
                ' for this number and year again.
                SalvaDOC()
                SalvaFtPR()


            Else    ' User chose No.
                Exit Sub

            End If

        Else

            ' Display message.
            If MsgBox("Salvare il documento N°:" & TextBox57.Text & ", Anno:" & TextBox147.Text & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                ' New document: there is nothing to delete, so the rows are issued directly, with
                ' the same online branch as in the edit path.
                emettifatturaNORMALE()
                If Principale.TextBoxFOL.Text <> 0 Then UpFatturaOnLine()
                If Principale.TextBoxFOL.Text <> 0 Then
                    If ModFattura.Visible = False And DelFattura.Visible = False Then
                        SbloccaFattureOnline()
                    End If
                    Me.Close()
                    Exit Sub
                End If
                SalvaDOC()

                SalvaFtPR()


            Else    ' User chose No.
                Exit Sub

            End If

        End If

        ' Reached only after the local save path completes; the early exits above leave the
        ' connection as the called methods left it.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

    End Sub

    ''' <summary>
    ''' Cascade delete for one number and year. It removes the DocFtPAPR12 header first, keeping its
    ''' ID in DOC. It then walks each FattureElettronichePR12 row with that DOC, deleting the
    ''' matching Fatture invoice with its child tables, and then the electronic invoice row with all
    ''' of its saved detail tables. The caller passes text, which is converted implicitly to
    ''' Integer.
    ''' </summary>
    Private Sub DeleteALL(NumeroI As Integer, AnnoI As Integer)

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim DOC As Integer

        Dim SQL As String
        Dim myCommand As OleDbCommand
        Dim dataReader As OleDbDataReader

        SQL = "SELECT ID FROM DocFtPAPR12 WHERE Numero=" & NumeroI & " AND Anno=" & AnnoI & ""
        myCommand = New OleDbCommand(SQL, objConnection)
        dataReader = myCommand.ExecuteReader()
        dataReader.Read()
        ' If no header matches, Read returns False and reading column 0 throws; SAVEDOCUMENTO
        ' calls this only after counting at least one row.
        DOC = dataReader(0)
        dataReader.Close()

        SQL = "DELETE * FROM DocFtPAPR12 WHERE ID=" & DOC & ""
        Dim myCommand8 As OleDbCommand = New OleDbCommand(SQL, objConnection)
        Dim dataReader8 As OleDbDataAdapter = myCommand8.ExecuteScalar()

        ' The count is taken first so that the loop below reads exactly that many rows from the
        ' SELECT * reader.
        SQL = "SELECT Count(*) FROM FattureElettronichePR12 WHERE DOC=" & DOC & ""
        Dim myCommand4 As OleDbCommand = New OleDbCommand(SQL, objConnection)
        Dim dataReader4 As OleDbDataReader = myCommand4.ExecuteReader()
        dataReader4.Read()
        Dim NumeroR4 As Integer = dataReader4(0)
        dataReader4.Close()

        If NumeroR4 > 0 Then
            SQL = "SELECT * FROM FattureElettronichePR12 WHERE DOC=" & DOC & ""
            Dim myCommand15 As OleDbCommand = New OleDbCommand(SQL, objConnection)
            Dim dataReader15 As OleDbDataReader = myCommand15.ExecuteReader()
            For I = 0 To NumeroR4 - 1

                dataReader15.Read()
                ' Column 0 is read as the electronic invoice ID, which keys every IDFattura
                ' deletion further down.
                Dim NDOC As Integer = dataReader15(0)

                ' If the Fatture lookup finds nothing or fails, the value stays 0 and the five
                ' deletions below run with ID or Fattura equal to 0.
                Dim NDOCTotaleRiga As Integer = 0
                Try
                    ' Columns 2, 3 and 6 of the electronic invoice row give Numero, ANNO and
                    ' Numerazione. Single quotes are doubled for the SQL literal, so A'B is sent
                    ' as 'A''B'.
                    SQL = "SELECT ID FROM Fatture WHERE Numero=" & dataReader15(2) & " AND ANNO=" & dataReader15(3) & " AND Numerazione='" & dataReader15(6).ToString.Replace("'", "''") & "'"
                    Dim myCommand245 As OleDbCommand = New OleDbCommand(SQL, objConnection)
                    Dim dataReader245 As OleDbDataReader = myCommand245.ExecuteReader()
                    dataReader245.Read()
                    NDOCTotaleRiga = dataReader245(0)
                    dataReader245.Close()
                Catch ex As Exception

                End Try

                ' This group is keyed by the Fatture ID; the header, customer, content and IVA
                ' rows of that invoice all go.
                SQL = "DELETE * FROM Fatture WHERE ID=" & NDOCTotaleRiga & ""
                Dim myCommand140 As OleDbCommand = New OleDbCommand(SQL, objConnection)
                Dim dataReader140 As OleDbDataAdapter = myCommand140.ExecuteScalar()

                SQL = "DELETE * FROM IntestazioneFattura WHERE Fattura=" & NDOCTotaleRiga & ""
                Dim myCommand33 As OleDbCommand = New OleDbCommand(SQL, objConnection)
                Dim dataReader33 As OleDbDataAdapter = myCommand33.ExecuteScalar()

                SQL = "DELETE * FROM ClienteFattura WHERE Fattura=" & NDOCTotaleRiga & ""
                Dim myCommand340 As OleDbCommand = New OleDbCommand(SQL, objConnection)
                Dim dataReader340 As OleDbDataAdapter = myCommand340.ExecuteScalar()

                SQL = "DELETE * FROM ContenutoFattura WHERE Fattura=" & NDOCTotaleRiga & ""
                Dim myCommand36 As OleDbCommand = New OleDbCommand(SQL, objConnection)
                Dim dataReader36 As OleDbDataAdapter = myCommand36.ExecuteScalar()

                SQL = "DELETE * FROM IVAFatture WHERE IDFattura=" & NDOCTotaleRiga & ""
                Dim myCommand44 As OleDbCommand = New OleDbCommand(SQL, objConnection)
                Dim dataReader44 As OleDbDataAdapter = myCommand44.ExecuteScalar()

                ' From here on, rows are keyed by the electronic invoice ID NDOC rather than by
                ' the Fatture ID.
                SQL = "DELETE * FROM FattureElettronichePR12 WHERE ID=" & NDOC & ""
                Dim myCommand25 As OleDbCommand = New OleDbCommand(SQL, objConnection)
                Dim dataReader25 As OleDbDataAdapter = myCommand25.ExecuteScalar()

                ' Each saved body section of the electronic invoice (attachments, goods and
                ' services, DDT, general data, payment, references) has its own table, and each is
                ' cleared by IDFattura.
                SQL = "DELETE * FROM FattureElettronichePR12CorpoSalvaAllegati WHERE IDFattura=" & NDOC & ""
                Dim myCommand9 As OleDbCommand = New OleDbCommand(SQL, objConnection)
                Dim dataReader9 As OleDbDataAdapter = myCommand9.ExecuteScalar()

                SQL = "DELETE * FROM FattureElettronichePR12CorpoSalvaDatiBeniServiziCA WHERE IDFattura=" & NDOC & ""
                Dim myCommand14 As OleDbCommand = New OleDbCommand(SQL, objConnection)
                Dim dataReader14 As OleDbDataAdapter = myCommand14.ExecuteScalar()

                SQL = "DELETE * FROM FattureElettronichePR12CorpoSalvaDatiBeniServiziDG WHERE IDFattura=" & NDOC & ""
                Dim myCommand15x As OleDbCommand = New OleDbCommand(SQL, objConnection)
                Dim dataReader15x As OleDbDataAdapter = myCommand15x.ExecuteScalar()

                SQL = "DELETE * FROM FattureElettronichePR12CorpoSalvaDatiBeniServiziDL WHERE IDFattura=" & NDOC & ""
                Dim myCommand16 As OleDbCommand = New OleDbCommand(SQL, objConnection)
                Dim dataReader16 As OleDbDataAdapter = myCommand16.ExecuteScalar()

                SQL = "DELETE * FROM FattureElettronichePR12CorpoSalvaDatiBeniServiziSM WHERE IDFattura=" & NDOC & ""
                Dim myCommand17 As OleDbCommand = New OleDbCommand(SQL, objConnection)
                Dim dataReader17 As OleDbDataAdapter = myCommand17.ExecuteScalar()

                SQL = "DELETE * FROM FattureElettronichePR12CorpoSalvaDatiDDTDDT WHERE IDFattura=" & NDOC & ""
                Dim myCommand18 As OleDbCommand = New OleDbCommand(SQL, objConnection)
                Dim dataReader18 As OleDbDataAdapter = myCommand18.ExecuteScalar()

                SQL = "DELETE * FROM FattureElettronichePR12CorpoSalvaDatiDDTDT WHERE IDFattura=" & NDOC & ""
                Dim myCommand19 As OleDbCommand = New OleDbCommand(SQL, objConnection)
                Dim dataReader19 As OleDbDataAdapter = myCommand19.ExecuteScalar()

                SQL = "DELETE * FROM FattureElettronichePR12CorpoSalvaDatiDDTFP WHERE IDFattura=" & NDOC & ""
                Dim myCommand20 As OleDbCommand = New OleDbCommand(SQL, objConnection)
                Dim dataReader20 As OleDbDataAdapter = myCommand20.ExecuteScalar()

                SQL = "DELETE * FROM FattureElettronichePR12CorpoSalvaDatiGeneraliCP WHERE IDFattura=" & NDOC & ""
                Dim myCommand1 As OleDbCommand = New OleDbCommand(SQL, objConnection)
                Dim dataReader1 As OleDbDataAdapter = myCommand1.ExecuteScalar()

                SQL = "DELETE * FROM FattureElettronichePR12CorpoSalvaDatiGeneraliDG WHERE IDFattura=" & NDOC & ""
                Dim myCommand2 As OleDbCommand = New OleDbCommand(SQL, objConnection)
                Dim dataReader2 As OleDbDataAdapter = myCommand2.ExecuteScalar()

                SQL = "DELETE * FROM FattureElettronichePR12CorpoSalvaDatiGeneraliSM WHERE IDFattura=" & NDOC & ""
                Dim myCommand3 As OleDbCommand = New OleDbCommand(SQL, objConnection)
                Dim dataReader3 As OleDbDataAdapter = myCommand3.ExecuteScalar()

                SQL = "DELETE * FROM FattureElettronichePR12CorpoSalvaDatiPagamento WHERE IDFattura=" & NDOC & ""
                Dim myCommand4x As OleDbCommand = New OleDbCommand(SQL, objConnection)
                Dim dataReader4x As OleDbDataAdapter = myCommand4x.ExecuteScalar()

                SQL = "DELETE * FROM FattureElettronichePR12CorpoSalvaDatiRiferimentoDCE WHERE IDFattura=" & NDOC & ""
                Dim myCommand5 As OleDbCommand = New OleDbCommand(SQL, objConnection)
                Dim dataReader5 As OleDbDataAdapter = myCommand5.ExecuteScalar()

                SQL = "DELETE * FROM FattureElettronichePR12CorpoSalvaDatiRiferimentoDCO WHERE IDFattura=" & NDOC & ""
                Dim myCommand6 As OleDbCommand = New OleDbCommand(SQL, objConnection)
                Dim dataReader6 As OleDbDataAdapter = myCommand6.ExecuteScalar()

                SQL = "DELETE * FROM FattureElettronichePR12CorpoSalvaDatiRiferimentoDFC WHERE IDFattura=" & NDOC & ""
                Dim myCommand7 As OleDbCommand = New OleDbCommand(SQL, objConnection)
                Dim dataReader7 As OleDbDataAdapter = myCommand7.ExecuteScalar()

                SQL = "DELETE * FROM FattureElettronichePR12CorpoSalvaDatiRiferimentoDR WHERE IDFattura=" & NDOC & ""
                Dim myCommand8x As OleDbCommand = New OleDbCommand(SQL, objConnection)
                Dim dataReader8x As OleDbDataAdapter = myCommand8x.ExecuteScalar()

                SQL = "DELETE * FROM FattureElettronichePR12CorpoSalvaDatiRiferimentoDSAL WHERE IDFattura=" & NDOC & ""
                Dim myCommand9x As OleDbCommand = New OleDbCommand(SQL, objConnection)
                Dim dataReader9x As OleDbDataAdapter = myCommand9x.ExecuteScalar()

                SQL = "DELETE * FROM FattureElettronichePR12CorpoSalvaDatiRiferimentoDV WHERE IDFattura=" & NDOC & ""
                Dim myCommand10 As OleDbCommand = New OleDbCommand(SQL, objConnection)
                Dim dataReader10 As OleDbDataAdapter = myCommand10.ExecuteScalar()

                SQL = "DELETE * FROM FattureElettronichePR12CorpoSalvaDatiRiferimentoOA WHERE IDFattura=" & NDOC & ""
                Dim myCommand11 As OleDbCommand = New OleDbCommand(SQL, objConnection)
                Dim dataReader11 As OleDbDataAdapter = myCommand11.ExecuteScalar()

                ' Header sections saved for the electronic invoice are cleared the same way, also
                ' keyed by IDFattura.
                SQL = "DELETE * FROM FattureElettronichePR12IntestazioneSalvaCC WHERE IDFattura=" & NDOC & ""
                Dim myCommand12 As OleDbCommand = New OleDbCommand(SQL, objConnection)
                Dim dataReader12 As OleDbDataAdapter = myCommand12.ExecuteScalar()

                SQL = "DELETE * FROM FattureElettronichePR12IntestazioneSalvaCP WHERE IDFattura=" & NDOC & ""
                Dim myCommand13 As OleDbCommand = New OleDbCommand(SQL, objConnection)
                Dim dataReader13 As OleDbDataAdapter = myCommand13.ExecuteScalar()

                SQL = "DELETE * FROM FattureElettronichePR12IntestazioneSalvaDT WHERE IDFattura=" & NDOC & ""
                Dim myCommand14x As OleDbCommand = New OleDbCommand(SQL, objConnection)
                Dim dataReader14x As OleDbDataAdapter = myCommand14x.ExecuteScalar()

                SQL = "DELETE * FROM FattureElettronichePR12IntestazioneSalvaRF WHERE IDFattura=" & NDOC & ""
                Dim myCommand16x As OleDbCommand = New OleDbCommand(SQL, objConnection)
                Dim dataReader16x As OleDbDataAdapter = myCommand16x.ExecuteScalar()

                SQL = "DELETE * FROM FattureElettronichePR12IntestazioneSalvaTI WHERE IDFattura=" & NDOC & ""
                Dim myCommand18x As OleDbCommand = New OleDbCommand(SQL, objConnection)
                Dim dataReader18x As OleDbDataAdapter = myCommand18x.ExecuteScalar()

            Next

            ' Closed only after the loop, since every Read above comes from this one reader.
            dataReader15.Close()

        End If

    End Sub

    ''' <summary>
    ''' Inserts the DocFtPAPR12 header row for the current number and year. The values are bound
    ''' positionally, and the shared connection is closed when done.
    ''' </summary>
    Private Sub SalvaDOC()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim SQL As String

        SQL = "INSERT INTO DocFtPAPR12 (Numero,Anno) VALUES (?,?)"
        Dim myCommand0 As OleDbCommand = New OleDbCommand(SQL, objConnection)
        myCommand0.Parameters.AddWithValue("@Numero", CInt(TextBox57.Text))
        myCommand0.Parameters.AddWithValue("@Anno", CInt(TextBox147.Text))
        Dim dataReader0 As OleDbDataAdapter = myCommand0.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

    End Sub


End Class
