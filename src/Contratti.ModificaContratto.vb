' Saves, deletes and lists contracts and saves contract types for the Contratti form, working on
' the Access tables through the shared objConnection. EspandiContratto loads one contract into the
' fields. Button10 then runs ModContratto, which writes the letterhead, contract and customer rows
' back, rebuilds the contract's attachment files and rows from its type, and logs the change in
' Operazioni. Button9 runs DelContratto, which removes the contract's folder and rows and logs the
' deletion. After either one, ResetContratto clears the fields and LoadContratti refreshes
' DataGridView1, with TextBox33 carrying the current contract ID throughout.
Imports System.Data.OleDb

Partial Public Class Contratti
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Path of the letterhead logo. EspandiContratto sets it only when the stored file exists.
    ''' ModContratto declares a local of the same name and saves TextBox38 instead, so this field is
    ''' not what gets written.
    ''' </summary>
    Dim Logo As String

    ''' <summary>
    ''' Contract list filled by LoadContratti. Column 0 holds the contract ID, which the CellClick
    ''' prompt and EspandiContratto read from the current row.
    ''' </summary>
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Holds customer IDs at the same indexes as the names in ComboBox1. ModContratto takes the ID
    ''' at ComboBox1's index, while LoadContratti parses ComboBox2.Text.
    ''' </summary>
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox24 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox25 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox31 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox30 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox32 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' ID of the loaded contract. ResetContratto sets it to "0", which Button9 and Button10 treat
    ''' as no selection.
    ''' </summary>
    Friend WithEvents TextBox33 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox8 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox35 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox34 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents DateTimePicker2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents CheckBox9 As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridView6 As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Contract type IDs, index-aligned with the type names in ComboBox3. ModContratto picks the
    ''' type ID at ComboBox3's selected index.
    ''' </summary>
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents DateTimePicker3 As System.Windows.Forms.DateTimePicker
    Friend WithEvents RadioButton7 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton8 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox39 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Writes the form back to the contract whose ID is in TextBox33, updating
    ''' ContrattiIntestazione, Contratti and ContrattiCliente in turn. If the selected type has
    ''' attachments, it then empties the contract folder, copies in the type's files and recreates
    ''' the ContrattiAllegati rows. Finally it logs the change. Text goes into the SQL with single
    ''' quotes doubled, so D'Amico is written as D''Amico.
    ''' </summary>
    Private Sub ModContratto()
        Dim Nome As String = TextBox6.Text.Replace("'", "''")
        Dim Via As String = TextBox7.Text.Replace("'", "''")
        Dim NCivico As String = TextBox8.Text.Replace("'", "''")
        Dim CAP As String = TextBox10.Text.Replace("'", "''")
        Dim Provincia As String = TextBox12.Text.Replace("'", "''")
        Dim Stato As String = TextBox13.Text.Replace("'", "''")
        Dim CCIAA As String = TextBox9.Text.Replace("'", "''")
        Dim Piva As String = TextBox14.Text.Replace("'", "''")
        Dim CF As String = TextBox11.Text.Replace("'", "''")
        ' This local hides the Logo field, so the letterhead row receives TextBox38's text, which
        ' EspandiContratto only fills when the logo file exists.
        Dim Logo As String = TextBox38.Text.Replace("'", "''")

        ' The If operator evaluates only the chosen branch. An unchecked CheckBox8 gives 0 without
        ' touching the lists, while a checked one needs a ComboBox1 selection, because index -1 is
        ' out of range for Items.
        Dim IDCliente As Object = If(CheckBox8.Checked, ComboBox2.Items(ComboBox1.SelectedIndex), 0)
        Dim CDStipula As String
        Dim CDScad As String
        ' Dates are built month/day/year because they are placed in #...# literals below, which
        ' Access reads in that order. For example, the 5th of January becomes 1/5 followed by the
        ' year.
        CDStipula = DateTimePicker3.Value.Month & "/" & DateTimePicker3.Value.Day & "/" & DateTimePicker3.Value.Year
        CDScad = DateTimePicker2.Value.Month & "/" & DateTimePicker2.Value.Day & "/" & DateTimePicker2.Value.Year
        Dim CKScad As Integer = 0

        Dim Firmato As Integer = 0
        Dim Saldato As Integer = 0

        Dim Cifra As Double
        ' Dots become commas before the implicit conversion to Double, which uses the current
        ' culture. With a comma-decimal culture, typed 12.5 becomes 12,5 and reads as twelve and a
        ' half.
        Cifra = TextBox35.Text.Replace(".", ",")
        Dim IDF As Integer = 0
        ' An empty TextBox31 or TextBox30 means no linked invoice or quote and is stored as 0.
        ' EspandiContratto treats that same value as no link.
        If Not TextBox31.Text = "" Then
            IDF = TextBox31.Text
        End If
        Dim IDP As Integer = 0
        If Not TextBox30.Text = "" Then
            IDP = TextBox30.Text
        End If
        ' Defaults to Totale unless RadioButton2 or RadioButton3 is checked. These exact strings
        ' are what EspandiContratto matches to select the radio button again.
        Dim ModCifra As String = "Totale"
        Dim Oggetto As String = TextBox34.Text.Replace("'", "''")

        If RadioButton2.Checked = True Then
            ModCifra = "Orario"
        End If
        If RadioButton3.Checked = True Then
            ModCifra = "Giornaliero"
        End If
        ' Flags are stored as 1 or 0. EspandiContratto ticks CheckBox1, CheckBox3 and CheckBox9
        ' back only for the value 1.
        If CheckBox1.Checked = True Then
            Firmato = 1
        End If
        If CheckBox3.Checked = True Then
            Saldato = 1
        End If
        If CheckBox9.Checked = True Then
            CKScad = 1
        End If

        ' Gives the same result as the If expression above for an unchecked box, so the contract
        ' is saved with IDCliente 0.
        If CheckBox8.Checked = False Then
            IDCliente = 0
        End If

        Dim CoordPag As String = TextBox39.Text.Replace("'", "''")
        ' Defaults to Bonifico Bancario. When both RadioButton7 and RadioButton8 report checked,
        ' the later test wins and Altro is stored.
        Dim ModPag As String = "Bonifico Bancario"
        If RadioButton7.Checked = True Then ModPag = "Bollettino Postale"
        If RadioButton8.Checked = True Then ModPag = "Altro"

        ' The connection is opened before the Try so the Finally always has it to close. An
        ' exception still leaves the method after the Finally and skips the success message.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Try

        ' Each contract gets its own folder, PercorsoDati\Contratti\ID (for example
        ' ...\Contratti\42). It is created if missing, and its path is saved in
        ' Contratti.percorso, which DelContratto later deletes.
        Dim ID As Integer = TextBox33.Text
        If Not IO.Directory.Exists(Principale.PercorsoDati + "\Contratti" + "\" & ID) Then
            IO.Directory.CreateDirectory(Principale.PercorsoDati + "\Contratti" + "\" & ID)
        End If
        Dim Percorso As String = Principale.PercorsoDati + "\Contratti" + "\" & ID
        Percorso = Percorso.ToString

        Dim query6 As Object
        Dim query As OleDbCommand
        Dim dr As OleDbDataAdapter


        ' This UPDATE only changes an existing letterhead row for the contract. If none exists,
        ' nothing is written and no row is created.
        query6 = "UPDATE ContrattiIntestazione SET Nome='" & Nome & "',Via='" & Via & "',N='" & NCivico & "',CAP='" & CAP & "',Citta='" & Provincia & "',Stato='" & Stato & "',Piva='" & Piva & "',CF='" & CF & "',CCIAA='" & CCIAA & "',Logo='" & Logo & "' WHERE IDContratto=" & ID

        query = New OleDbCommand(query6, objConnection)

        ' An UPDATE yields no result set, so ExecuteScalar returns Nothing here. Only the side
        ' effect on the table matters.
        dr = query.ExecuteScalar()


        ' The type ID comes from ComboBox4 at ComboBox3's index, so a type must be selected.
        query6 = "UPDATE Contratti SET IDTipologia=" & ComboBox4.Items(ComboBox3.SelectedIndex) & ",IDCliente=" & IDCliente & ","
        query6 = query6 & "DataStipula=#" & CDStipula & "#,DataScadenzaCheck=" & CKScad & ",DataScadenza=#" & CDScad & "#,Firmato=" & Firmato & ","
        ' Cifra is concatenated as text inside quotes, so it is written in the current culture's
        ' format, such as 12,5 with a comma culture.
        query6 = query6 & "Saldato=" & Saldato & ",Cifra='" & Cifra & "',Modalitàcifra='" & ModCifra & "',"
        query6 = query6 & "IDFattura=" & IDF & ",IDPreventivo=" & IDP & ",Oggetto='" & Oggetto & "',"
        query6 = query6 & "percorso='" & Percorso & "',ModalitàPagamento='" & ModPag & "',CoordinatePagamento='" & CoordPag & "' WHERE ID=" & ID

        Dim query2 As OleDbCommand = New OleDbCommand(query6, objConnection)
        Dim dr2 As OleDbDataAdapter = query2.ExecuteScalar()


        ' Each customer TextBox is written to the column EspandiContratto fills it from.
        ' IDContratto is set to the same ID, so the row keeps its link.
        query6 = "UPDATE ContrattiCliente SET IDContratto=" & ID & ", RagSociale='" & TextBox20.Text.Replace("'", "''") & "', Cognome='" & TextBox19.Text.Replace("'", "''") & "',"
        query6 = query6 & " Nome='" & TextBox21.Text.Replace("'", "''") & "', Via='" & TextBox23.Text.Replace("'", "''") & "', N='" & TextBox17.Text.Replace("'", "''") & "',"
        query6 = query6 & " CAP='" & TextBox16.Text.Replace("'", "''") & "', Città='" & TextBox24.Text.Replace("'", "''") & "', Piva='" & TextBox25.Text.Replace("'", "''") & "',"
        query6 = query6 & " CF='" & TextBox15.Text.Replace("'", "''") & "', Stato='" & TextBox18.Text.Replace("'", "''") & "', Provincia='" & TextBox22.Text.Replace("'", "''") & "' WHERE IDContratto=" & ID

        Dim query3 As OleDbCommand = New OleDbCommand(query6, objConnection)
        Dim dr3 As OleDbDataAdapter = query3.ExecuteScalar()

        Dim Numero As Integer
        Dim NumeroAll As Integer
        Dim reader As OleDbDataReader

        ' The type's attachment count decides whether the contract's attachments are rebuilt. With
        ' a count of 0, the existing files and ContrattiAllegati rows are left unchanged.
        query6 = "SELECT Count(*) FROM ContrattiTipologiaAllegati WHERE IDTipologia=" & ComboBox4.Items(ComboBox3.SelectedIndex)
        Dim query5 As OleDbCommand = New OleDbCommand(query6, objConnection)
        reader = query5.ExecuteReader()
        reader.Read()
        Numero = reader(0)
        reader.Close()


        If Numero > 0 Then

            Try
                ' Any failure ends this deletion loop without a message, and the rebuild
                ' continues. Files that remain are overwritten only when a copied file has the
                ' same name.
                For Each FileAllegato As String In IO.Directory.GetFiles(Percorso)
                    IO.File.Delete(FileAllegato)
                Next
            Catch ex As Exception

            End Try

            ' The contract's attachment rows are removed and recreated from the type, so the
            ' contract's set always mirrors the type's current list.
            query6 = "DELETE FROM ContrattiAllegati WHERE IDContratto=" & ID
            Dim query7 As OleDbCommand = New OleDbCommand(query6, objConnection)
            Dim dr7 As OleDbDataAdapter = query7.ExecuteScalar()

            query6 = "SELECT * FROM  ContrattiTipologiaAllegati WHERE IDTipologia=" & ComboBox4.Items(ComboBox3.SelectedIndex)
            Dim query8 As OleDbCommand
            Dim reader2 As OleDbDataReader
            query8 = New OleDbCommand(query6, objConnection)
            reader2 = query8.ExecuteReader()
            Dim NomeAllegato As String = ""
            ' The loop reads exactly the number of rows counted above and numbers them from 1.
            ' With three type attachments, the contract gets rows 1, 2 and 3. Each row takes its
            ' description from column 3 and its path inside the contract folder, such as
            ' ...\Contratti\42\file.pdf.
            For NumeroAll = 0 To Numero - 1
                reader2.Read()
                NomeAllegato = IO.Path.GetFileName(reader2(4).ToString)
                Try
                    ' The copy overwrites an existing file of that name. A failed copy is skipped,
                    ' but its row below is still inserted with the destination path.
                    System.IO.File.Copy(reader2(4).ToString, (Percorso & "\" & NomeAllegato).ToString, True)
                Catch ex As Exception

                End Try


                query6 = "INSERT INTO ContrattiAllegati (IDContratto, Numero,Descrizione, percorso)"
                query6 = query6 & " VALUES (" & ID & "," & NumeroAll + 1 & ",'" & reader2(3).ToString.Replace("'", "''") & "','" & (Percorso & "\" & NomeAllegato).ToString.Replace("'", "''") & "')"
                Dim query9 As OleDbCommand
                Dim dr9 As OleDbDataAdapter
                query9 = New OleDbCommand(query6, objConnection)
                dr9 = query9.ExecuteScalar()
            Next
            reader2.Close()

        End If

        ' The connection is closed and reopened before the log insert, and the Finally closes it
        ' again afterwards.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim Operatore As String = Principale.TextBox6.Text
        Operatore = Operatore.Replace("'", "''")

        ' The date goes in as culture-formatted text. The time is hour and minute without padding,
        ' so 09:05 is written as 9:5.
        query6 = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','"
        ' The log text names the ID, the customer names, the subject and the amount as they appear
        ' on the form, not as they were read from the database.
        query6 = query6 & "Modificato il Contratto ID:" & TextBox33.Text & " - " & TextBox20.Text.Replace("'", "''") & " " & TextBox19.Text.Replace("'", "''") & " " & TextBox21.Text.Replace("'", "''") & " (" & TextBox34.Text.Replace("'", "''") & " - " & TextBox35.Text.Replace("'", "''") & ")','" & Operatore & "');"

        Dim query4 As OleDbCommand = New OleDbCommand(query6, objConnection)
        Dim dr4 As OleDbDataAdapter = query4.ExecuteScalar()

        Finally
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End Try

        ' Reached only when no statement in the Try threw.
        MsgBox("Contratto Modificato!", MsgBoxStyle.Information)

    End Sub


    Private Sub Button9_Click(sender As System.Object, e As System.EventArgs) Handles Button9.Click

        ' The text is compared as a number, so the "0" that ResetContratto leaves counts as no
        ' contract.
        If TextBox33.Text < 1 Then
            MsgBox("Nessun Contratto Selezionato!", MsgBoxStyle.Critical)
            Exit Sub
        End If

        If MsgBox("Eliminare il Contratto ID:" & TextBox33.Text & " - " & TextBox32.Text & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

            ' ResetContratto runs after the delete so the cleared form and the reloaded list no
            ' longer show the removed contract.
            DelContratto()
            ResetContratto()

        End If

    End Sub

    ''' <summary>
    ''' Deletes the contract with ID TextBox33: its folder, then its rows in Contratti,
    ''' ContrattiIntestazione, ContrattiCliente and ContrattiAllegati, then logs the deletion. The
    ''' path, subject, amount and customer names are read first, because the folder delete and the
    ''' log text need them after the rows are gone.
    ''' </summary>
    Private Sub DelContratto()
        Dim ID As Integer = TextBox33.Text

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim query8 As Object
        Dim query As OleDbCommand
        Dim query2 As OleDbCommand
        Dim query3 As OleDbCommand
        Dim query4 As OleDbCommand
        Dim query5 As OleDbCommand
        Dim dr As OleDbDataAdapter
        Dim dr2 As OleDbDataAdapter
        Dim dr3 As OleDbDataAdapter
        Dim dr4 As OleDbDataAdapter
        Dim reader4 As OleDbDataReader

        Dim Percorso As String
        Dim Oggetto As String
        Dim Cifra As String

        query8 = "SELECT ID,Percorso,Oggetto,Cifra FROM Contratti WHERE ID=" & ID
        query5 = New OleDbCommand(query8, objConnection)
        reader4 = query5.ExecuteReader()
        ' A Contratti row for the ID must exist; otherwise reading its columns fails.
        reader4.Read()
        Percorso = reader4(1).ToString
        Oggetto = reader4(2).ToString.Replace("'", "''")
        Cifra = reader4(3).ToString.Replace("'", "''")
        reader4.Close()

        Dim reader5 As OleDbDataReader
        query8 = "SELECT IDContratto,RagSociale,Cognome,Nome FROM ContrattiCliente WHERE IDContratto=" & ID
        query5 = New OleDbCommand(query8, objConnection)
        reader5 = query5.ExecuteReader()
        ' A ContrattiCliente row must exist too. Its names are used only to build the log text.
        reader5.Read()
        Dim RS As String = reader5(1).ToString.Replace("'", "''")
        Dim Cognome As String = reader5(2).ToString.Replace("'", "''")
        Dim Nome As String = reader5(3).ToString.Replace("'", "''")
        reader5.Close()

        Try
            ' The folder is deleted recursively. Errors such as a missing folder or a locked file
            ' are ignored, so the rows are still removed.
            System.IO.Directory.Delete(Percorso.ToString, True)
        Catch ex As Exception

        End Try

        ' Rows are removed from the main table first and then from the three dependent tables, all
        ' keyed by the same contract ID.
        query8 = "DELETE FROM Contratti WHERE ID=" & ID
        query = New OleDbCommand(query8, objConnection)
        dr = query.ExecuteScalar()

        query8 = "DELETE FROM ContrattiIntestazione WHERE IDContratto=" & ID
        query2 = New OleDbCommand(query8, objConnection)
        dr2 = query2.ExecuteScalar()

        query8 = "DELETE FROM ContrattiCliente WHERE IDContratto=" & ID
        query3 = New OleDbCommand(query8, objConnection)
        dr3 = query3.ExecuteScalar()

        query8 = "DELETE FROM ContrattiAllegati WHERE IDContratto=" & ID
        query4 = New OleDbCommand(query8, objConnection)
        dr4 = query4.ExecuteScalar()


        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim Operatore As String = Principale.TextBox6.Text
        Operatore = Operatore.Replace("'", "''")

        Dim query9 As OleDbCommand
        Dim dr5 As OleDbDataAdapter
        ' Uses the same log format as ModContratto: culture date text and unpadded hour:minute.
        query8 = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','"
        query8 = query8 & "Eliminato il Contratto ID:" & ID & " - " & RS & " " & Cognome & " " & Nome & " (" & Oggetto & " - " & Cifra & ")','" & Operatore & "');"

        query9 = New OleDbCommand(query8, objConnection)
        dr5 = query9.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        MsgBox("Contratto Eliminato!", MsgBoxStyle.Information)

    End Sub

    Private Sub DataGridView1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        ' Asks before loading, because EspandiContratto overwrites every field, including unsaved
        ' edits.
        If MsgBox("Caricare i dati del Contratto ID:" & DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            DataGridView6.Rows.Clear()

            EspandiContratto()

        End If


    End Sub

    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    ''' <summary>
    ''' While this is 1, LoadContratti returns at once, so RadioButton4 and RadioButton5 changes do
    ''' not reload the list.
    ''' </summary>
    Dim Avvio As Integer

    ''' <summary>
    ''' Either radio button reloads the list. RadioButton5 decides inside LoadContratti whether to
    ''' filter by customer.
    ''' </summary>
    Private Sub RadioButton4_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton4.CheckedChanged
        LoadContratti()
    End Sub

    Private Sub RadioButton5_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton5.CheckedChanged
        LoadContratti()
    End Sub

    ''' <summary>
    ''' Fills DataGridView1 with the contracts, all of them or, with RadioButton5 checked, only
    ''' those of the customer selected in ComboBox1 (its ID in ComboBox2).
    ''' </summary>
    Private Sub LoadContratti()
        If Avvio = 1 Then Exit Sub
        DataGridView1.Rows.Clear()
        Dim QueryCliente As String = ""
        ' OleDb binds "?" placeholders by position, so the single parameter added below fills this
        ' one.
        If RadioButton5.Checked = True Then QueryCliente = " WHERE IDCliente=?"
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim objCommand As New OleDbCommand("SELECT * FROM Contratti" & QueryCliente & " ORDER BY ID", objConnection)
        ' Val reads the leading number and gives 0 for non-numeric text. For example, "12abc"
        ' gives 12 and an empty string gives 0.
        If QueryCliente <> "" Then objCommand.Parameters.AddWithValue("?", CInt(Val(ComboBox2.Text)))
        Dim objReader As OleDbDataReader = objCommand.ExecuteReader
        Dim x As Integer = 0
        While objReader.Read()
            ' The grid was cleared above, so the row just added sits at index x.
            DataGridView1.Rows.Add(1)
            DataGridView1.Item(0, x).Value = objReader.Item(0)
            Dim objCommand1 As New OleDbCommand("SELECT Nome FROM ContrattiTipologia WHERE ID=?", objConnection)
            objCommand1.Parameters.AddWithValue("?", objReader.Item(1))
            ' ExecuteScalar returns Nothing when no type has that ID, which leaves the cell empty.
            DataGridView1.Item(1, x).Value = objCommand1.ExecuteScalar
            Dim objCommand3 As New OleDbCommand("SELECT RagioneSociale,Cognome,Nome FROM Anagrafica WHERE ID=?", objConnection)
            objCommand3.Parameters.AddWithValue("?", objReader.Item(2))
            Dim objReader3 As OleDbDataReader = objCommand3.ExecuteReader
            ' With a company name, the cell shows "Company (Surname Name)"; otherwise it shows
            ' "Surname Name". A missing customer leaves the cell empty.
            If objReader3.Read() Then
                If objReader3.Item(0).ToString <> "" Then
                    DataGridView1.Item(2, x).Value = objReader3.Item(0) & " (" & objReader3.Item(1) & " " & objReader3.Item(2) & ")"
                Else
                    DataGridView1.Item(2, x).Value = objReader3.Item(1) & " " & objReader3.Item(2)
                End If
            End If
            objReader3.Close()
            ' Column 13 is the text EspandiContratto puts in TextBox34, which ModContratto saves
            ' as Oggetto.
            DataGridView1.Item(3, x).Value = objReader.Item(13).ToString
            ' Keeps the first 10 characters of the date text. That is the date part when the
            ' culture writes it as dd/mm/yyyy, and shorter text would make Substring throw.
            DataGridView1.Item(4, x).Value = objReader.Item(4).ToString.Substring(0, 10)
            DataGridView1.Item(5, x).Value = objReader.Item(6).ToString.Substring(0, 10)
            ' Any nonzero flag shows SI. Columns 7 and 8 are the values EspandiContratto maps to
            ' CheckBox1 and CheckBox3.
            DataGridView1.Item(6, x).Value = If(objReader.Item(7) = 0, "NO", "SI")
            DataGridView1.Item(7, x).Value = If(objReader.Item(8) = 0, "NO", "SI")
            ' These defaults are replaced only when a row with the stored invoice or quote ID is
            ' found.
            DataGridView1.Item(8, x).Value = "Nessuna"
            DataGridView1.Item(9, x).Value = "Nessuno"
            Dim objCommand2 As New OleDbCommand("SELECT * FROM Fatture WHERE ID=?", objConnection)
            objCommand2.Parameters.AddWithValue("?", objReader.Item(11))
            Dim objReader2 As OleDbDataReader = objCommand2.ExecuteReader
            ' If the invoice columns 1 to 4 hold 7, A, B and C, the cell shows "N°7 - A/B/C".
            If objReader2.Read() Then DataGridView1.Item(8, x).Value = "N°" & objReader2.Item(1) & " - " & objReader2.Item(2) & "/" & objReader2.Item(3) & "/" & objReader2.Item(4)
            objReader2.Close()
            ' The command variable is reused for the quote lookup, with the same display format as
            ' the invoice.
            objCommand2 = New OleDbCommand("SELECT * FROM Preventivi WHERE ID=?", objConnection)
            objCommand2.Parameters.AddWithValue("?", objReader.Item(12))
            objReader2 = objCommand2.ExecuteReader
            If objReader2.Read() Then DataGridView1.Item(9, x).Value = "N°" & objReader2.Item(1) & " - " & objReader2.Item(2) & "/" & objReader2.Item(3) & "/" & objReader2.Item(4)
            objReader2.Close()
            x += 1
        End While
        objReader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Saves the type selected in DataGridView2 (its ID in TextBox4) with the name, description,
    ''' date and attachments now on the form, as InsTipologiaContratto does for a new one.
    ''' </summary>
    Private Sub ModTipologia()
        Dim objCommand As OleDbCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' The count includes the type being edited, so saving without changing its name still
        ' raises the duplicate prompt.
        objCommand = New OleDbCommand("SELECT count(*) FROM ContrattiTipologia WHERE Nome=?", objConnection)
        objCommand.Parameters.AddWithValue("?", TextBox2.Text)
        If objCommand.ExecuteScalar > 0 Then
            ' Answering No stops the change and sets NoReset so the caller keeps the form contents.
            If MsgBox("Esiste già una Tipologia con questo nome. Proseguire ugualmente?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                NoReset = 1
                If objConnection.State = ConnectionState.Open Then objConnection.Close()
                Exit Sub
            End If
            ' The suggested suffix is the total number of types plus one. With 5 types, "Base"
            ' becomes "Base(6)".
            Dim TotNomi As Integer = New OleDbCommand("SELECT count(*) FROM ContrattiTipologia", objConnection).ExecuteScalar
            If MsgBox("Rinominare la Tipologia in: '" & TextBox2.Text & "(" & TotNomi + 1 & ")' ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                TextBox2.Text = TextBox2.Text & "(" & TotNomi + 1 & ")"
            End If
        End If
        ' Parameters are positional, so they must be added in the order of the "?" marks: name,
        ' description, date, ID.
        objCommand = New OleDbCommand("UPDATE ContrattiTipologia SET Nome=?,Descrizione=?,DataCreazione=? WHERE ID=?", objConnection)
        objCommand.Parameters.AddWithValue("?", TextBox2.Text)
        objCommand.Parameters.AddWithValue("?", TextBox3.Text)
        objCommand.Parameters.AddWithValue("?", DateTimePicker1.Value.Date)
        objCommand.Parameters.AddWithValue("?", CInt(TextBox4.Text))
        objCommand.ExecuteScalar()
        ' The attachment rows are rebuilt from DataGridView3, which holds the complete set.
        objCommand = New OleDbCommand("DELETE FROM ContrattiTipologiaAllegati WHERE IDTipologia=?", objConnection)
        objCommand.Parameters.AddWithValue("?", CInt(TextBox4.Text))
        objCommand.ExecuteScalar()
        ' The folder name joins ID and name, for example ...\Allegati\3_Base. Renaming a type
        ' therefore copies its files into a new folder and leaves the old one in place.
        Dim Cartella As String = Principale.PercorsoDati & "\Contratti\Allegati\" & TextBox4.Text & "_" & TextBox2.Text
        If Not System.IO.Directory.Exists(Cartella) Then System.IO.Directory.CreateDirectory(Cartella)
        For x As Integer = 0 To DataGridView3.RowCount - 1
            ' DataGridView3 column 3 is the file's current path, column 1 its number and column 2
            ' its description.
            Dim Origine As String = DataGridView3(3, x).Value.ToString
            Dim NomeFile As String = IO.Path.GetFileName(Origine)
            ' A file already in the type's folder is left where it is; a failed copy is ignored.
            Try
                System.IO.File.Copy(Origine, Cartella & "\" & NomeFile, True)
            Catch ex As Exception
            End Try
            objCommand = New OleDbCommand("INSERT INTO ContrattiTipologiaAllegati (IDTipologia,Numero,Descrizione,percorso) VALUES (?,?,?,?)", objConnection)
            objCommand.Parameters.AddWithValue("?", CInt(TextBox4.Text))
            objCommand.Parameters.AddWithValue("?", CInt(DataGridView3(1, x).Value))
            objCommand.Parameters.AddWithValue("?", DataGridView3(2, x).Value.ToString)
            ' The stored path points into the type folder. ModContratto later copies from this
            ' path into each contract's folder.
            objCommand.Parameters.AddWithValue("?", Cartella & "\" & NomeFile)
            objCommand.ExecuteScalar()
        Next
        objCommand = New OleDbCommand("INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (?,?,?,?)", objConnection)
        ' Uses the same log format as the contract operations: culture date text and unpadded
        ' hour:minute.
        objCommand.Parameters.AddWithValue("?", CStr(Now.Date))
        objCommand.Parameters.AddWithValue("?", Now.Hour & ":" & Now.Minute)
        objCommand.Parameters.AddWithValue("?", "Modificata la Tipologia di Contratto " & TextBox4.Text & " - " & TextBox2.Text & " - " & TextBox3.Text)
        objCommand.Parameters.AddWithValue("?", Principale.TextBox6.Text)
        objCommand.ExecuteScalar()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        MsgBox("Tipologia di Contratto Modificata!", MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Modifies the contract loaded with EspandiContratto, with the same check as Button9.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        ' Val makes empty or non-numeric text count as 0, so that case also reports no selection.
        If Val(TextBox33.Text) < 1 Then
            MsgBox("Nessun Contratto Selezionato!", MsgBoxStyle.Critical)
            Exit Sub
        End If
        If MsgBox("Modificare il Contratto ID:" & TextBox33.Text & " - " & TextBox32.Text & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ModContratto()
            ' Runs after ModContratto returns normally. If ModContratto throws, the form keeps the
            ' edited values.
            ResetContratto()
        End If
    End Sub

    ''' <summary>
    ''' Clears the contract fields after a change or delete, shows the company letterhead
    ''' again and reloads the contract list.
    ''' </summary>
    Private Sub ResetContratto()
        ' "0" is the no-contract value that Button9 and Button10 check.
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
        ' These match ModContratto's defaults, Totale and Bonifico Bancario.
        RadioButton1.Checked = True
        RadioButton6.Checked = True
        DateTimePicker2.Value = Date.Today
        DateTimePicker3.Value = Date.Today
        riempicampi()
        ' The reload still honors Avvio and the RadioButton5 customer filter.
        LoadContratti()
    End Sub
End Class
