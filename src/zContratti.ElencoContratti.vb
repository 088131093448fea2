' Edits contract types and contracts stored in MySQL from a Windows Forms form. A type can be
' renamed with a duplicate-name check, can have its attachment list rebuilt and can be marked
' deleted. Contracts are listed with lookups into other tables and are inserted together with
' their letterhead, customer and attachment rows. Methods open the shared objConnection when it is
' closed and close it at the end, and LoadContratti also uses objConnection2 so its outer reader
' stays open while lookups run. The selected type and contract travel through text boxes (TextBox4
' for the type ID, TextBox33 for the contract ID), and paired combo boxes hold display text and
' IDs at matching indexes.
Imports MySql.Data.MySqlClient
Partial Public Class zContratti
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' While this holds 1, LoadContratti returns at once without touching the grid, so events such
    ''' as the radio button changes do not reload the list.
    ''' </summary>
    Dim Avvio As Integer
    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls, as RadioButton5_CheckedChanged and
    ''' ComboBox3_SelectedIndexChanged do below.
    ''' </summary>
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox34 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox8 As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Saves the edited type from TextBox2, TextBox3 and DateTimePicker1 over the row whose ID is
    ''' in TextBox4. It then replaces that type's attachment rows with one row per DataGridView3
    ''' row, copying each file into the type's folder, and writes an Operazioni log row.
    ''' </summary>
    Private Sub ModTipologia()
        Dim objCommand, objCommand1, objCommand3 As MySqlCommand
        Dim objAdapter, objadapter1 As MySqlDataAdapter
        Dim SQLNomi As String
        Dim FlagNome As String = ""
        Dim SQLNomePers As String = ""
        Dim objreader As MySqlDataReader
        Dim TotNomiPers As Integer
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' The count matches every row with this name, with no filter on ID or Eliminato.
        SQLNomePers = "SELECT count(*) FROM ContrattiTipologia WHERE Nome=@Nome"
        objCommand3 = New MySqlCommand(SQLNomePers, objConnection)
        objCommand3.Parameters.AddWithValue("@Nome", TextBox2.Text)
        objreader = objCommand3.ExecuteReader
        objreader.Read()
        TotNomiPers = objreader.Item(0)
        objreader.Close()
        If TotNomiPers > 0 Then
            If MsgBox("Esiste già una Tipologia con questo nome. Proseguire ugualmente?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                ' When the user declines, NoReset is set to 1 and nothing is saved.
                NoReset = 1
                Exit Sub
            Else
                Dim objCommandNomiTOT As MySqlCommand
                Dim objreaderNomiTOT As MySqlDataReader
                Dim TotNomi As Integer
                Dim SQLNomiTOT As Object

                ' The suffix is the total row count plus one: with 4 rows, a name "X" becomes
                ' "X(5)". Deleted rows also raise the count, and if the user declines the rename
                ' the save goes on with the repeated name.
                SQLNomiTOT = "SELECT count(*) FROM ContrattiTipologia"
                objCommandNomiTOT = New MySqlCommand(SQLNomiTOT, objConnection)
                objreaderNomiTOT = objCommandNomiTOT.ExecuteReader
                objreaderNomiTOT.Read()
                TotNomi = objreaderNomiTOT.Item(0)
                objreaderNomiTOT.Close()
                If MsgBox("Rinominare la Tipologia in: '" & TextBox2.Text & "(" & TotNomi + 1 & ")' ?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Else
                    TextBox2.Text = TextBox2.Text & "(" & TotNomi + 1 & ")"
                End If
            End If
        End If

        ' The type row and its attachments are keyed by TextBox4.
        SQLNomi = "UPDATE ContrattiTipologia SET Nome=@Nome,Descrizione=@Descrizione,DataCreazione=@DataCreazione WHERE ID=@ID"
        objCommand = New MySqlCommand(SQLNomi, objConnection)
        objCommand.Parameters.AddWithValue("@Nome", TextBox2.Text)
        objCommand.Parameters.AddWithValue("@Descrizione", TextBox3.Text)
        ' DataCreazione takes only the date part of DateTimePicker1, formatted by
        ' Principale.DataMySql in its "D" mode.
        objCommand.Parameters.AddWithValue("@DataCreazione", Principale.DataMySql(DateTimePicker1.Value.Date, "D"))
        objCommand.Parameters.AddWithValue("@ID", TextBox4.Text)
        objAdapter = objCommand.ExecuteScalar
        ' All old attachment rows are removed first and rebuilt from the grid below, so rows taken
        ' out of DataGridView3 disappear and the remaining ones take the grid's numbers and
        ' descriptions.
        SQLNomi = "DELETE FROM ContrattiTipologiaAllegati WHERE IDTipologia=@IDTipologia"
        objCommand = New MySqlCommand(SQLNomi, objConnection)
        objCommand.Parameters.AddWithValue("@IDTipologia", TextBox4.Text)
        objAdapter = objCommand.ExecuteScalar
        Try
            ' Errors from the file deletion are swallowed, so a failure here does not stop the
            ' save.
            IO.File.Delete((Principale.PercorsoDati & "\Contratti\Allegati\" & TextBox4.Text & "_" & TextBox2.Text & "\*.*").ToString)
        Catch ex As Exception
        End Try
        ' Column 1 supplies Numero, column 2 Descrizione and column 3 the source path; an empty
        ' grid leaves the type with no attachment rows.
        For x As Integer = 0 To DataGridView3.RowCount - 1
            ' The file name of column 3: "C:\doc\a.pdf" gives "a.pdf".
            FlagNome = IO.Path.GetFileName(DataGridView3.Item(3, x).Value.ToString)
            ' A failed copy is ignored, and the row below is still inserted with the destination
            ' path.
            Try
                IO.File.Copy(DataGridView3.Item(3, x).Value.ToString, (Principale.PercorsoDati & "\Contratti\Allegati\" & TextBox4.Text & "_" & TextBox2.Text & "\" & FlagNome).ToString, True)
            Catch ex As Exception
            End Try
            ' The stored path is built from the possibly renamed TextBox2, so it matches the
            ' folder the copy above wrote to.
            SQLNomePers = Principale.PercorsoDati & "\Contratti\Allegati\" & TextBox4.Text & "_" & TextBox2.Text & "\" & FlagNome
            SQLNomi = "INSERT INTO ContrattiTipologiaAllegati (IDTipologia,Numero,Descrizione,percorso) VALUES (@IDTipologia,@Numero,@Descrizione,@Percorso)"
            objCommand = New MySqlCommand(SQLNomi, objConnection)
            objCommand.Parameters.AddWithValue("@IDTipologia", TextBox4.Text)
            objCommand.Parameters.AddWithValue("@Numero", DataGridView3.Item(1, x).Value.ToString)
            objCommand.Parameters.AddWithValue("@Descrizione", DataGridView3.Item(2, x).Value.ToString)
            objCommand.Parameters.AddWithValue("@Percorso", SQLNomePers)
            objAdapter = objCommand.ExecuteScalar
        Next
        ' The connection is closed and reopened around the log insert, and each half opens it only
        ' if it finds it closed.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim UtenteSQL As String
        UtenteSQL = Principale.TextBox6.Text

        SQLNomi = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,@Testo,@Utente);"
        objCommand1 = New MySqlCommand(SQLNomi, objConnection)
        objCommand1.Parameters.AddWithValue("@Data", Principale.DataMySql(Now.Date, "D"))
        ' Hour and minute are joined unpadded, so 9:05 gives "9:5" before DataMySql converts it.
        objCommand1.Parameters.AddWithValue("@Ora", Principale.DataMySql(Now.Hour & ":" & Now.Minute, ""))
        objCommand1.Parameters.AddWithValue("@Testo", "Modificata la Tipologia di Contratto " & TextBox26.Text & " - " & TextBox2.Text & " - " & TextBox3.Text)
        objCommand1.Parameters.AddWithValue("@Utente", UtenteSQL)
        objadapter1 = objCommand1.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        MsgBox("Tipologia di Contratto Modificata!", MsgBoxStyle.Information)
    End Sub
    ''' <summary>
    ''' The order matters: the row is marked deleted while the fields still hold its name for the
    ''' log, then the fields are cleared and the type list is reloaded.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If MsgBox("Eliminare la Tipologia di Contratto " & TextBox4.Text & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            DELTipologia()
            ResetTipologia()
            LoadTipologieContratti()
        End If
    End Sub
    ''' <summary>
    ''' Marks the type with ID TextBox4 as deleted and logs it, using the name and description still
    ''' shown in TextBox2 and TextBox3.
    ''' </summary>
    Private Sub DELTipologia()
        Dim objCommand, objCommand1 As MySqlCommand
        Dim objAdapter, objadapter1 As MySqlDataAdapter
        Dim SQLNomi As Object
        Dim Dataoggi As String = DateTimePicker1.Value.Month & "/" & DateTimePicker1.Value.Day & "/" & DateTimePicker1.Value.Year
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' Deletion is soft: the row stays with Eliminato=1, and its attachment rows and files are
        ' left in place.
        SQLNomi = "UPDATE ContrattiTipologia SET Eliminato=1 WHERE ID=@ID"
        objCommand = New MySqlCommand(SQLNomi, objConnection)
        objCommand.Parameters.AddWithValue("@ID", TextBox4.Text)
        objAdapter = objCommand.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim UtenteSQL As String
        UtenteSQL = Principale.TextBox6.Text

        SQLNomi = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,@Testo,@Utente);"
        objCommand1 = New MySqlCommand(SQLNomi, objConnection)
        objCommand1.Parameters.AddWithValue("@Data", Principale.DataMySql(Now.Date, "D"))
        objCommand1.Parameters.AddWithValue("@Ora", Principale.DataMySql(Now.Hour & ":" & Now.Minute, ""))
        objCommand1.Parameters.AddWithValue("@Testo", "Eliminata la Tipologia di Contratto " & TextBox26.Text & " - " & TextBox2.Text & " - " & TextBox3.Text)
        objCommand1.Parameters.AddWithValue("@Utente", UtenteSQL)
        objadapter1 = objCommand1.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        MsgBox("Tipologia di Contratto Eliminata!", MsgBoxStyle.Information)
    End Sub
    ''' <summary>
    ''' Keeps ComboBox4, which holds the type IDs, at the same index as ComboBox3, so InsContratto
    ''' reads the ID that matches the chosen name.
    ''' </summary>
    Private Sub ComboBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox3.SelectedIndexChanged
        ComboBox4.SelectedIndex = ComboBox3.SelectedIndex
        ComboBox4.SelectedText = ComboBox4.Items.Item(ComboBox3.SelectedIndex)
    End Sub
    ''' <summary>
    ''' A change in either radio button reloads the list; with RadioButton5 checked it is restricted
    ''' to one customer.
    ''' </summary>
    Private Sub RadioButton4_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton4.CheckedChanged
        LoadContratti()
    End Sub
    Private Sub RadioButton5_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton5.CheckedChanged
        LoadContratti()
    End Sub
    ''' <summary>
    ''' Refills DataGridView1 with one row per contract: all of them, or only those for the customer
    ''' ID in ComboBox2.SelectedText when RadioButton5 is checked. It counts the matching rows
    ''' first, then reads them on objConnection2 while each lookup into ContrattiTipologia,
    ''' Anagrafica, Fatture and Preventivi runs on objConnection, because a MySQL connection serves
    ''' one open reader at a time.
    ''' </summary>
    Private Sub LoadContratti()
        If Avvio = 1 Then Exit Sub
        DataGridView1.Rows.Clear()
        Dim objCommand, objCommand1, objCommand2, objCommand3 As MySqlCommand
        Dim objReader, objreader1, objreader2, objreader3 As MySqlDataReader
        Dim Totale As Integer
        Dim Query As String
        Dim QueryCliente As String = ""
        If RadioButton5.Checked = True Then
            QueryCliente = " WHERE IDCliente=@IDCliente"
        End If
        ' Ricerca numero contratti
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' @IDCliente is added in both queries but is used only when QueryCliente supplies the
        ' WHERE clause.
        Query = "SELECT Count(*) FROM Contratti " & QueryCliente
        objCommand = New MySqlCommand(Query, objConnection)
        objCommand.Parameters.AddWithValue("@IDCliente", ComboBox2.SelectedText)
        objReader = objCommand.ExecuteReader
        objReader.Read()
        Totale = objReader.Item(0)
        objReader.Close()
        ' fine
        If Totale > 0 Then
            Query = "SELECT * FROM  Contratti " & QueryCliente
            If objConnection2.State = ConnectionState.Closed Then objConnection2.Open()
            Dim objCommand5 As New MySqlCommand(Query, objConnection2)
            objCommand5.Parameters.AddWithValue("@IDCliente", ComboBox2.SelectedText)
            Dim objReader4 As MySqlDataReader = objCommand5.ExecuteReader
            ' The loop runs Totale times, the count read above. The objReader4 indexes are column
            ' positions in Contratti, used as 1 for the type ID, 2 for the customer ID, 11 for the
            ' invoice ID, 12 for the quote ID and 13 for the text in grid column 3.
            For x As Integer = 0 To Totale - 1
                objReader4.Read()
                DataGridView1.Rows.Add(1)
                DataGridView1.Item(0, x).Value = objReader4.Item(0)
                Query = "SELECT * FROM  ContrattiTipologia WHERE ID=@ID"
                objCommand1 = New MySqlCommand(Query, objConnection)
                objCommand1.Parameters.AddWithValue("@ID", objReader4.Item(1))
                objreader1 = objCommand1.ExecuteReader
                objreader1.Read()
                DataGridView1.Item(1, x).Value = objreader1.Item(1)
                objreader1.Close()
                Query = "SELECT * FROM  Anagrafica WHERE ID=@ID"
                objCommand3 = New MySqlCommand(Query, objConnection)
                objCommand3.Parameters.AddWithValue("@ID", objReader4.Item(2))
                objreader3 = objCommand3.ExecuteReader
                objreader3.Read()
                If objreader3.Item(1).ToString <> "" Then
                    ' When column 1 of the Anagrafica row is not empty, the cell reads "A (B C)"
                    ' from columns 1, 2 and 3; otherwise it reads only "B C".
                    DataGridView1.Item(2, x).Value = objreader3.Item(1) & " (" & objreader3.Item(2) & " " & objreader3.Item(3) & ")"
                Else
                    DataGridView1.Item(2, x).Value = objreader3.Item(2) & " " & objreader3.Item(3)
                End If
                objreader3.Close()
                DataGridView1.Item(3, x).Value = objReader4.Item(13).ToString
                ' Only the first ten characters of the date text are kept, which drops a time part
                ' that follows a ten-character date.
                DataGridView1.Item(4, x).Value = objReader4.Item(4).ToString.Substring(0, 10)
                DataGridView1.Item(5, x).Value = objReader4.Item(6).ToString.Substring(0, 10)
                ' Zero shows "NO" and any other value shows "SI", here and in the next column.
                If objReader4.Item(7) = 0 Then
                    DataGridView1.Item(6, x).Value = "NO"
                Else
                    DataGridView1.Item(6, x).Value = "SI"
                End If
                If objReader4.Item(8) = 0 Then
                    DataGridView1.Item(7, x).Value = "NO"
                Else
                    DataGridView1.Item(7, x).Value = "SI"
                End If
                ' CheckBox8 is set on each pass, so after the loop it reflects only the last
                ' contract's customer ID.
                If objReader4.Item(2) > 0 Then
                    CheckBox8.Checked = True
                Else
                    CheckBox8.Checked = False
                End If
                ' When no invoice matches the ID, Read finds no row and reading Item throws, so
                ' the catch shows "Nessuna"; the quote lookup below does the same with "Nessuno".
                Try
                    Query = "SELECT * FROM Fatture WHERE ID=@ID"
                    objCommand2 = New MySqlCommand(Query, objConnection)
                    objCommand2.Parameters.AddWithValue("@ID", objReader4.Item(11))
                    objreader2 = objCommand2.ExecuteReader
                    objreader2.Read()
                    ' Shown as "N°" and column 1, then columns 2, 3 and 4 joined by slashes.
                    DataGridView1.Item(8, x).Value = "N°" & objreader2.Item(1) & " - " & objreader2.Item(2) & "/" & objreader2.Item(3) & "/" & objreader2.Item(4)
                    objreader2.Close()
                Catch ex As Exception
                    objreader2.Close()
                    DataGridView1.Item(8, x).Value = "Nessuna"
                End Try
                Try
                    Query = "SELECT * FROM Preventivi WHERE ID=@ID"
                    objCommand2 = New MySqlCommand(Query, objConnection)
                    objCommand2.Parameters.AddWithValue("@ID", objReader4.Item(12))
                    objreader2 = objCommand2.ExecuteReader
                    objreader2.Read()
                    DataGridView1.Item(9, x).Value = "N°" & objreader2.Item(1) & " - " & objreader2.Item(2) & "/" & objreader2.Item(3) & "/" & objreader2.Item(4)
                    objreader2.Close()
                Catch ex As Exception
                    objreader2.Close()
                    DataGridView1.Item(9, x).Value = "Nessuno"
                End Try
            Next
            objReader4.Close()
            If objConnection2.State = ConnectionState.Open Then objConnection2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub
    Private Sub Button17_Click(sender As Object, e As EventArgs)
    End Sub
    ''' <summary>
    ''' TextBox34, saved as Oggetto, must be non-empty before anything is written; ResetContratto
    ''' then clears the form and reloads the list.
    ''' </summary>
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        If TextBox34.Text <> "" Then
            InsContratto()
            ResetContratto()
        Else
            MsgBox("Inserire il bene in oggetto!", MsgBoxStyle.Critical)
        End If
    End Sub

    ''' <summary>
    ''' Modifies the contract loaded with EspandiContratto, with the same check as Button9.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        ' ResetContratto sets TextBox33 to "0", so this refuses until a contract is loaded again;
        ' Val of an empty or non-numeric text is also 0.
        If Val(TextBox33.Text) < 1 Then
            MsgBox("Nessun Contratto Selezionato!", MsgBoxStyle.Critical)
            Return
        End If
        If MsgBox("Modificare il Contratto ID:" & TextBox33.Text & " - " & TextBox32.Text & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ModContratto()
            ResetContratto()
        End If
    End Sub

    ''' <summary>
    ''' Saves the form as a new contract: the Contratti row, its letterhead and customer rows and
    ''' the copies of its type's attachments under PercorsoDati\Contratti\ID, as ModContratto
    ''' does for an existing one, then logs it.
    ''' </summary>
    Private Sub InsContratto()
        Dim IDCliente As Object = 0
        ' The customer ID is 0 unless CheckBox8 is checked and a customer is chosen; ComboBox2
        ' holds the IDs at the same indexes as the entries in ComboBox1.
        If CheckBox8.Checked And ComboBox1.SelectedIndex >= 0 Then IDCliente = ComboBox2.Items(ComboBox1.SelectedIndex)
        ' Val reads only a dot as the decimal separator, so "12,50" becomes "12.50" and gives 12.5
        ' instead of 12.
        Dim Cifra As Double = Val(TextBox35.Text.Replace(",", "."))
        ' Each mode starts at its default and is overwritten by whichever later radio button is
        ' checked.
        Dim Modalitàcifra As String = "Totale"
        If RadioButton2.Checked Then Modalitàcifra = "Orario"
        If RadioButton3.Checked Then Modalitàcifra = "Giornaliero"
        Dim ModalitàPagamento As String = "Bonifico Bancario"
        If RadioButton7.Checked Then ModalitàPagamento = "Bollettino Postale"
        If RadioButton8.Checked Then ModalitàPagamento = "Altro"
        ' ComboBox3 must have a selection; a SelectedIndex of -1 makes this lookup throw before
        ' any row is written.
        Dim IDTipologia As Object = ComboBox4.Items(ComboBox3.SelectedIndex)

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim sql As String = "INSERT INTO Contratti (IDTipologia,IDCliente,IDIntestaztione,DataStipula,DataScadenzaCheck,DataScadenza,Firmato,Saldato,Cifra,Modalitàcifra,IDFattura,IDPreventivo,Oggetto,percorso,ModalitàPagamento,CoordinatePagamento)"
        ' IDIntestaztione is written as 0 and percorso as an empty string; the path is filled in
        ' below once the new ID is known.
        sql &= " VALUES (@IDTipologia,@IDCliente,0,@DataStipula,@DataScadenzaCheck,@DataScadenza,@Firmato,@Saldato,@Cifra,@Modalitacifra,@IDFattura,@IDPreventivo,@Oggetto,'',@ModalitaPagamento,@CoordinatePagamento)"
        Dim cmd As New MySqlCommand(sql, objConnection)
        cmd.Parameters.AddWithValue("@IDTipologia", IDTipologia)
        cmd.Parameters.AddWithValue("@IDCliente", IDCliente)
        cmd.Parameters.AddWithValue("@DataStipula", Principale.DataMySql(DateTimePicker3.Value.Date, "D"))
        cmd.Parameters.AddWithValue("@DataScadenzaCheck", If(CheckBox9.Checked, 1, 0))
        cmd.Parameters.AddWithValue("@DataScadenza", Principale.DataMySql(DateTimePicker2.Value.Date, "D"))
        cmd.Parameters.AddWithValue("@Firmato", If(CheckBox1.Checked, 1, 0))
        cmd.Parameters.AddWithValue("@Saldato", If(CheckBox3.Checked, 1, 0))
        cmd.Parameters.AddWithValue("@Cifra", Cifra)
        cmd.Parameters.AddWithValue("@Modalitacifra", Modalitàcifra)
        ' An empty or non-numeric TextBox31 or TextBox30 stores 0 for the invoice or the quote.
        cmd.Parameters.AddWithValue("@IDFattura", CInt(Val(TextBox31.Text)))
        cmd.Parameters.AddWithValue("@IDPreventivo", CInt(Val(TextBox30.Text)))
        cmd.Parameters.AddWithValue("@Oggetto", TextBox34.Text)
        cmd.Parameters.AddWithValue("@ModalitaPagamento", ModalitàPagamento)
        cmd.Parameters.AddWithValue("@CoordinatePagamento", TextBox39.Text)
        cmd.ExecuteNonQuery()
        ' The new contract is taken to be the highest ID, as the other forms do after an insert.
        Dim IDContratto As Integer = New MySqlCommand("SELECT Max(ID) FROM Contratti", objConnection).ExecuteScalar()

        ' Each contract gets a folder named after its ID, for example PercorsoDati\Contratti\42
        ' for ID 42, and the folder is created if missing.
        Dim Percorso As String = Principale.PercorsoDati & "\Contratti\" & IDContratto
        If Not System.IO.Directory.Exists(Percorso) Then System.IO.Directory.CreateDirectory(Percorso)
        cmd = New MySqlCommand("UPDATE Contratti SET percorso=@Percorso WHERE ID=@ID", objConnection)
        cmd.Parameters.AddWithValue("@Percorso", Percorso)
        cmd.Parameters.AddWithValue("@ID", IDContratto)
        cmd.ExecuteNonQuery()

        ' The letterhead and customer rows are snapshots of the text boxes, keyed by the new
        ' contract ID.
        cmd = New MySqlCommand("INSERT INTO ContrattiIntestazione (IDContratto,Nome,Via,N,CAP,Citta,Stato,Piva,CF,CCIAA,Logo) VALUES (@IDContratto,@Nome,@Via,@N,@CAP,@Citta,@Stato,@Piva,@CF,@CCIAA,@Logo)", objConnection)
        cmd.Parameters.AddWithValue("@IDContratto", IDContratto)
        cmd.Parameters.AddWithValue("@Nome", TextBox6.Text)
        cmd.Parameters.AddWithValue("@Via", TextBox7.Text)
        cmd.Parameters.AddWithValue("@N", TextBox8.Text)
        cmd.Parameters.AddWithValue("@CAP", TextBox10.Text)
        cmd.Parameters.AddWithValue("@Citta", TextBox12.Text)
        cmd.Parameters.AddWithValue("@Stato", TextBox13.Text)
        cmd.Parameters.AddWithValue("@Piva", TextBox14.Text)
        cmd.Parameters.AddWithValue("@CF", TextBox11.Text)
        cmd.Parameters.AddWithValue("@CCIAA", TextBox9.Text)
        cmd.Parameters.AddWithValue("@Logo", TextBox38.Text)
        cmd.ExecuteNonQuery()

        cmd = New MySqlCommand("INSERT INTO ContrattiCliente (IDContratto,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia) VALUES (@IDContratto,@RagSociale,@Cognome,@Nome,@Via,@N,@CAP,@Citta,@Piva,@CF,@Stato,@Provincia)", objConnection)
        cmd.Parameters.AddWithValue("@IDContratto", IDContratto)
        cmd.Parameters.AddWithValue("@RagSociale", TextBox20.Text)
        cmd.Parameters.AddWithValue("@Cognome", TextBox19.Text)
        cmd.Parameters.AddWithValue("@Nome", TextBox21.Text)
        cmd.Parameters.AddWithValue("@Via", TextBox23.Text)
        cmd.Parameters.AddWithValue("@N", TextBox17.Text)
        cmd.Parameters.AddWithValue("@CAP", TextBox16.Text)
        cmd.Parameters.AddWithValue("@Citta", TextBox24.Text)
        cmd.Parameters.AddWithValue("@Piva", TextBox25.Text)
        cmd.Parameters.AddWithValue("@CF", TextBox15.Text)
        cmd.Parameters.AddWithValue("@Stato", TextBox18.Text)
        cmd.Parameters.AddWithValue("@Provincia", TextBox22.Text)
        cmd.ExecuteNonQuery()

        ' The type's attachments are read before the inserts, since a MySQL connection serves one
        ' open reader at a time.
        Dim Allegati As New List(Of String())
        cmd = New MySqlCommand("SELECT Descrizione,percorso FROM ContrattiTipologiaAllegati WHERE IDTipologia=@IDTipologia ORDER BY Numero", objConnection)
        cmd.Parameters.AddWithValue("@IDTipologia", IDTipologia)
        Dim rdr As MySqlDataReader = cmd.ExecuteReader()
        While rdr.Read()
            Allegati.Add(New String() {rdr(0).ToString, rdr(1).ToString})
        End While
        rdr.Close()
        ' Copies are renumbered from 1 in the order read, so type attachments numbered 2, 5 and 7
        ' become 1, 2 and 3. The source is the path stored on the type, and a failed copy is
        ' ignored while its row is still inserted.
        For i As Integer = 0 To Allegati.Count - 1
            Dim NomeFile As String = IO.Path.GetFileName(Allegati(i)(1))
            Try
                System.IO.File.Copy(Allegati(i)(1), Percorso & "\" & NomeFile, True)
            Catch ex As Exception
            End Try
            cmd = New MySqlCommand("INSERT INTO ContrattiAllegati (IDContratto,Numero,Descrizione,percorso) VALUES (@IDContratto,@Numero,@Descrizione,@Percorso)", objConnection)
            cmd.Parameters.AddWithValue("@IDContratto", IDContratto)
            cmd.Parameters.AddWithValue("@Numero", i + 1)
            cmd.Parameters.AddWithValue("@Descrizione", Allegati(i)(0))
            cmd.Parameters.AddWithValue("@Percorso", Percorso & "\" & NomeFile)
            cmd.ExecuteNonQuery()
        Next

        cmd = New MySqlCommand("INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,@Testo,@Utente);", objConnection)
        cmd.Parameters.AddWithValue("@Data", Principale.DataMySql(Now.Date, "D"))
        cmd.Parameters.AddWithValue("@Ora", Principale.DataMySql(Now.Hour & ":" & Now.Minute, ""))
        ' The log holds the amount text as typed in TextBox35, not the parsed Cifra.
        cmd.Parameters.AddWithValue("@Testo", "Inserito il Contratto ID:" & IDContratto & " - " & TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text & " (" & TextBox34.Text & " - " & TextBox35.Text & ")")
        cmd.Parameters.AddWithValue("@Utente", Principale.TextBox6.Text)
        cmd.ExecuteNonQuery()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        MsgBox("Contratto Inserito!", MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Clears the contract fields after an insert, change or delete, shows the company letterhead
    ''' again and reloads the contract list.
    ''' </summary>
    Private Sub ResetContratto()
        ' With TextBox33 at "0", Button10 reports that no contract is selected until another one
        ' is loaded.
        TextBox33.Text = "0"
        TextBox32.Text = ""
        TextBox34.Text = ""
        TextBox35.Text = "0"
        TextBox39.Text = ""
        TextBox28.Text = ""
        TextBox29.Text = ""
        TextBox30.Text = ""
        TextBox31.Text = ""
        TextBox36.Text = ""
        TextBox37.Text = ""
        DataGridView6.Rows.Clear()
        CheckBox1.Checked = False
        CheckBox3.Checked = False
        CheckBox9.Checked = False
        RadioButton1.Checked = True
        RadioButton6.Checked = True
        DateTimePicker2.Value = Date.Today
        DateTimePicker3.Value = Date.Today
        riempicampi()
        ' LoadContratti runs last so the grid shows the state after the insert or change; it does
        ' nothing while Avvio is 1.
        LoadContratti()
    End Sub
End Class
