' Edits and deletes contracts stored in a MySQL database, and loads a contract chosen from a grid.
' ModContratto reads the form's fields and rewrites the contract's header, main row and client
' row, all keyed on the ID in TextBox33. When the contract's type has template attachments, it
' also empties the contract's folder, copies the templates into it and rebuilds the attachment
' rows. It then writes a line to Operazioni. Button9_Click confirms and runs DelContratto, which
' reads the folder path and client names first, then removes the folder and the rows in four
' tables and logs the deletion. Both methods open objConnection if it is closed and close it at
' the end.
Partial Public Class zContratti
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Inside ModContratto a local variable of the same name hides this field, so the logo written
    ''' to ContrattiIntestazione comes from TextBox38 and not from here.
    ''' </summary>
    Private Logo As String
    ''' <summary>
    ''' Emptied before EspandiContratto loads a contract picked in DataGridView1, so rows from the
    ''' previous contract do not remain.
    ''' </summary>
    Friend WithEvents DataGridView6 As System.Windows.Forms.DataGridView
    Friend WithEvents TextBox30 As System.Windows.Forms.TextBox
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
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox39 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton7 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton8 As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox35 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents DateTimePicker3 As System.Windows.Forms.DateTimePicker
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents DateTimePicker2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents CheckBox9 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox33 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox32 As System.Windows.Forms.TextBox

    'Modificare un Contratto
    Private Sub ModContratto()
        ' All values are read from the controls before any connection is opened, and the header
        ' fields are later sent as parameters of the first UPDATE.
        Dim Nome As String = TextBox6.Text
        Dim Via As String = TextBox7.Text
        Dim Numero As String = TextBox8.Text
        Dim CAP As String = TextBox10.Text
        Dim Città As String = TextBox12.Text
        Dim Stato As String = TextBox13.Text
        Dim CCIAA As String = TextBox9.Text
        Dim Piva As String = TextBox14.Text
        Dim CF As String = TextBox11.Text
        Dim Logo As String = TextBox38.Text
        ' ComboBox2 holds the client IDs at the same positions as the entries shown in ComboBox1,
        ' so the two lists must stay aligned. Without a linked client (CheckBox8 unchecked) the
        ' lists are not read.
        Dim IDCliente As Object = If(CheckBox8.Checked, ComboBox2.Items(ComboBox1.SelectedIndex), 0)
        Dim datascacheck As Integer = 0
        Dim firmato As Integer = 0
        Dim saldato As Integer = 0
        ' Dots are turned into commas before the text is converted to Double, so the amount is
        ' read with a comma as the decimal separator. For example, "1250.50" becomes "1250,50",
        ' which a comma-decimal culture reads as 1250.5.
        Dim Cifra As Double = TextBox35.Text.Replace(".", ",")
        Dim IDFattura As Integer = 0
        ' An empty box leaves the ID at 0. Any other text is converted to Integer, and non-numeric
        ' text throws here, before the connection is opened.
        If TextBox31.Text <> "" Then
            IDFattura = TextBox31.Text
        End If
        Dim IDPreventivo As Integer = 0
        If TextBox30.Text <> "" Then
            IDPreventivo = TextBox30.Text
        End If
        ' "Totale" is the default. RadioButton3 is tested after RadioButton2, so if both were
        ' checked the result would be "Giornaliero".
        Dim Modalitàcifra As String = "Totale"
        Dim Oggetto As String = TextBox34.Text
        If RadioButton2.Checked Then Modalitàcifra = "Orario"
        If RadioButton3.Checked Then Modalitàcifra = "Giornaliero"
        If CheckBox1.Checked Then firmato = 1
        If CheckBox3.Checked Then saldato = 1
        If CheckBox9.Checked Then datascacheck = 1
        If CheckBox8.Checked = False Then IDCliente = 0
        Dim CoordinatePagamento As String = TextBox39.Text
        ' "Bonifico Bancario" is used when neither RadioButton7 nor RadioButton8 is checked.
        ' RadioButton8 is tested last, so it wins if both are set.
        Dim ModalitàPagamento As String = "Bonifico Bancario"
        If RadioButton7.Checked Then ModalitàPagamento = "Bollettino Postale"
        If RadioButton8.Checked Then ModalitàPagamento = "Altro"
        Dim IDContratto As Integer
        ' The connection is opened just before the Try, and the Finally below closes it whether
        ' the later steps succeed or fail.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Try
        ' The contract ID comes from TextBox33 and is concatenated into every WHERE clause below,
        ' so all the statements target the same contract. Non-numeric text throws here, and the
        ' Finally still runs.
        IDContratto = TextBox33.Text
        ' The folder is named after the contract ID under Principale.PercorsoDati, so contract 42
        ' gets ...\Contratti\42. It is created when absent so the template copies have a target,
        ' and its path is stored in Contratti.percorso.
        If Not System.IO.Directory.Exists(Principale.PercorsoDati & "\Contratti\" & IDContratto) Then System.IO.Directory.CreateDirectory(Principale.PercorsoDati & "\Contratti\" & IDContratto)
        Dim Percorso As String = (Principale.PercorsoDati & "\Contratti\" & IDContratto).ToString
        Dim sqlmod, sqlupdate6 As String
        sqlmod = "UPDATE ContrattiIntestazione SET Nome=@Nome,Via=@Via,N=@N,CAP=@CAP,Citta=@Citta,Stato=@Stato,Piva=@Piva,CF=@CF,CCIAA=@CCIAA,Logo=@Logo WHERE IDContratto=" & IDContratto
        Dim cmdm2 As New MySql.Data.MySqlClient.MySqlCommand(sqlmod, objConnection)
        cmdm2.Parameters.AddWithValue("@Nome", Nome)
        cmdm2.Parameters.AddWithValue("@Via", Via)
        cmdm2.Parameters.AddWithValue("@N", Numero)
        cmdm2.Parameters.AddWithValue("@CAP", CAP)
        cmdm2.Parameters.AddWithValue("@Citta", Città)
        cmdm2.Parameters.AddWithValue("@Stato", Stato)
        cmdm2.Parameters.AddWithValue("@Piva", Piva)
        cmdm2.Parameters.AddWithValue("@CF", CF)
        cmdm2.Parameters.AddWithValue("@CCIAA", CCIAA)
        cmdm2.Parameters.AddWithValue("@Logo", Logo)
        ' Only the effect of running the UPDATE matters here. The same ExecuteScalar pattern runs
        ' every UPDATE, DELETE and INSERT in this file.
        Dim dam2 As MySql.Data.MySqlClient.MySqlDataAdapter = cmdm2.ExecuteScalar()
        ' IDTipologia is taken from ComboBox4 at the index selected in ComboBox3, the same
        ' parallel-list pattern used for the client IDs. Flags and IDs are concatenated as
        ' numbers, while dates, the amount and free text go as parameters.
        sqlmod = "UPDATE Contratti SET IDTipologia=" & ComboBox4.Items(ComboBox3.SelectedIndex) & ",IDCliente=" & IDCliente & ","
        ' DataScadenza is always written from DateTimePicker2, even when CheckBox9 is unchecked.
        ' DataScadenzaCheck (0 or 1) records whether that date applies.
        sqlmod = sqlmod & "DataStipula=@DataStipula,DataScadenzaCheck=" & datascacheck & ",DataScadenza=@DataScadenza,Firmato=" & firmato & ","
        sqlmod = sqlmod & "Saldato=" & saldato & ",Cifra=@Cifra,Modalitàcifra=@Modalitacifra,"
        sqlmod = sqlmod & "IDFattura=" & IDFattura & ",IDPreventivo=" & IDPreventivo & ",Oggetto=@Oggetto,"
        sqlmod = sqlmod & "percorso=@Percorso,ModalitàPagamento=@ModalitaPagamento,CoordinatePagamento=@CoordinatePagamento WHERE ID=" & IDContratto

        Dim cmdm As New MySql.Data.MySqlClient.MySqlCommand(sqlmod, objConnection)
        ' Only the date part of each picker is passed, through Principale.DataMySql with the mode
        ' "D".
        cmdm.Parameters.AddWithValue("@DataStipula", Principale.DataMySql(DateTimePicker3.Value.Date, "D"))
        cmdm.Parameters.AddWithValue("@DataScadenza", Principale.DataMySql(DateTimePicker2.Value.Date, "D"))
        cmdm.Parameters.AddWithValue("@Cifra", CStr(Cifra))
        cmdm.Parameters.AddWithValue("@Modalitacifra", Modalitàcifra)
        cmdm.Parameters.AddWithValue("@Oggetto", Oggetto)
        cmdm.Parameters.AddWithValue("@Percorso", Percorso)
        cmdm.Parameters.AddWithValue("@ModalitaPagamento", ModalitàPagamento)
        cmdm.Parameters.AddWithValue("@CoordinatePagamento", CoordinatePagamento)
        Dim dam As MySql.Data.MySqlClient.MySqlDataAdapter = cmdm.ExecuteScalar()

        ' Rewrites the client details stored with the contract from the client text boxes. The
        ' parameter names repeat those of the header update, but they belong to a separate
        ' command, so they do not clash.
        sqlupdate6 = "UPDATE ContrattiCliente SET IDContratto=" & IDContratto & ", RagSociale=@RagSociale, Cognome=@Cognome,"
        sqlupdate6 = sqlupdate6 & " Nome=@Nome, Via=@Via, N=@N,"
        sqlupdate6 = sqlupdate6 & " CAP=@CAP, Città=@Citta, Piva=@Piva,"
        sqlupdate6 = sqlupdate6 & " CF=@CF, Stato=@Stato, Provincia=@Provincia WHERE IDContratto=" & IDContratto

        Dim cmd6 As New MySql.Data.MySqlClient.MySqlCommand(sqlupdate6, objConnection)
        cmd6.Parameters.AddWithValue("@RagSociale", TextBox20.Text)
        cmd6.Parameters.AddWithValue("@Cognome", TextBox19.Text)
        cmd6.Parameters.AddWithValue("@Nome", TextBox21.Text)
        cmd6.Parameters.AddWithValue("@Via", TextBox23.Text)
        cmd6.Parameters.AddWithValue("@N", TextBox17.Text)
        cmd6.Parameters.AddWithValue("@CAP", TextBox16.Text)
        cmd6.Parameters.AddWithValue("@Citta", TextBox24.Text)
        cmd6.Parameters.AddWithValue("@Piva", TextBox25.Text)
        cmd6.Parameters.AddWithValue("@CF", TextBox15.Text)
        cmd6.Parameters.AddWithValue("@Stato", TextBox18.Text)
        cmd6.Parameters.AddWithValue("@Provincia", TextBox22.Text)
        Dim daupdate6 As MySql.Data.MySqlClient.MySqlDataAdapter = cmd6.ExecuteScalar()

        ' Counts the template attachments defined for the contract's type. The count decides
        ' whether the attachments are rebuilt and how many rows are read from the template query
        ' below.
        Dim sql As String = "SELECT Count(*) FROM ContrattiTipologiaAllegati WHERE IDTipologia=" & ComboBox4.Items(ComboBox3.SelectedIndex)
        Dim cmdr As New MySql.Data.MySqlClient.MySqlCommand(sql, objConnection)
        Dim rdr As MySql.Data.MySqlClient.MySqlDataReader = cmdr.ExecuteReader()
        rdr.Read()
        Dim NumeroAllegati As Integer = rdr(0)
        rdr.Close()
        ' With no templates for the type, the existing files and ContrattiAllegati rows stay as
        ' they are. Otherwise every file in the contract's folder is deleted, with errors ignored,
        ' and the rows are rebuilt from the templates, so files added to the folder by other means
        ' are removed too.
        If NumeroAllegati > 0 Then
            Try
                For Each FileAllegato As String In IO.Directory.GetFiles(Percorso)
                    IO.File.Delete(FileAllegato)
                Next
            Catch ex As Exception
            End Try
            sql = "DELETE FROM ContrattiAllegati WHERE IDContratto=" & IDContratto
            Dim cmdi As New MySql.Data.MySqlClient.MySqlCommand(sql, objConnection)
            Dim dai As MySql.Data.MySqlClient.MySqlDataAdapter = cmdi.ExecuteScalar()
            sql = "SELECT * FROM  ContrattiTipologiaAllegati WHERE IDTipologia=" & ComboBox4.Items(ComboBox3.SelectedIndex)
            ' The template reader runs on a second connection because the INSERTs inside the loop
            ' use objConnection while this reader is still open.
            If objConnection2.State = ConnectionState.Closed Then objConnection2.Open()
            Dim cmdmodifica2 As New MySql.Data.MySqlClient.MySqlCommand(sql, objConnection2)
            Dim rdr2 As MySql.Data.MySqlClient.MySqlDataReader = cmdmodifica2.ExecuteReader()
            Dim nomefile As String = ""
            ' The loop runs as many times as the earlier count. Numero starts at 1, so three
            ' templates give rows numbered 1, 2 and 3.
            For i As Integer = 0 To NumeroAllegati - 1
                rdr2.Read()
                ' The file name: "C:\Modelli\a.pdf" gives "a.pdf".
                nomefile = IO.Path.GetFileName(rdr2(4).ToString)
                ' Column 4 of the template row is the source file and column 3 its description.
                ' The copy overwrites a file of the same name. If it fails, the error is ignored
                ' and the row is still inserted with the target path.
                Try
                    System.IO.File.Copy(rdr2(4).ToString, (Percorso & "\" & nomefile).ToString, True)
                Catch ex As Exception
                End Try
                sql = "INSERT INTO ContrattiAllegati (IDContratto, Numero,Descrizione, percorso)"
                sql = sql & " VALUES (" & IDContratto & "," & i + 1 & ",@Descrizione,@Percorso)"
                Dim cmdi2 As New MySql.Data.MySqlClient.MySqlCommand(sql, objConnection)
                cmdi2.Parameters.AddWithValue("@Descrizione", rdr2(3).ToString)
                cmdi2.Parameters.AddWithValue("@Percorso", (Percorso & "\" & nomefile).ToString)
                Dim dai2 As MySql.Data.MySqlClient.MySqlDataAdapter = cmdi2.ExecuteScalar()
            Next
            rdr2.Close()
            If objConnection2.State = ConnectionState.Open Then objConnection2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim utentedb As String = Principale.TextBox6.Text
        Dim sql4 As String
        ' Date and time of the change are logged. The time is built from hour and minute only, so
        ' 14:05:59 is logged as 14:05 (the text "14:5" parsed by CDate).
        sql4 = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Principale.DataMySql(Now.Date, "D") & "','" & Principale.DataMySql(CDate(Now.Hour & ":" & Now.Minute), "") & "',@Testo,@Utente);"
        Dim cmd4 As New MySql.Data.MySqlClient.MySqlCommand(sql4, objConnection)
        ' The log text uses the raw text of the client and amount boxes, not the converted Cifra
        ' value.
        cmd4.Parameters.AddWithValue("@Testo", "Modificato il Contratto ID:" & TextBox33.Text & " - " & TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text & " (" & TextBox34.Text & " - " & TextBox35.Text & ")")
        cmd4.Parameters.AddWithValue("@Utente", utentedb)
        Dim da4 As MySql.Data.MySqlClient.MySqlDataAdapter = cmd4.ExecuteScalar()
        Finally
        ' Both connections end up closed whether or not a step failed. An exception still
        ' propagates after this, and the success message below is then skipped.
        If objConnection2.State = ConnectionState.Open Then objConnection2.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End Try
        MsgBox("Contratto Modificato!", MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' A contract must be loaded, meaning TextBox33 holds an ID of at least 1. CDbl throws on empty
    ''' or non-numeric text. After a Yes, the contract is deleted and then ResetContratto runs.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        'Eliminare un Contratto
        If CDbl(TextBox33.Text) < 1 Then
            MsgBox("Nessun Contratto Selezionato!", MsgBoxStyle.Critical)
            Return
        End If
        If MsgBox("Eliminare il Contratto ID:" & TextBox33.Text & " - " & TextBox32.Text & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Call DelContratto()
            Call ResetContratto()
        End If
    End Sub

    ''' <summary>
    ''' Reads the folder path, subject and amount from Contratti and the client names from
    ''' ContrattiCliente before anything is deleted. The path is needed to remove the folder, and
    ''' the other values are used only in the log text written after the rows are gone.
    ''' </summary>
    Private Sub DelContratto()
        Dim IDContratto As Integer = TextBox33.Text
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim sqlelimina, sqlselect As String
        sqlselect = "SELECT ID,Percorso,Oggetto,Cifra FROM Contratti WHERE ID=" & IDContratto
        Dim cmdecho As New MySql.Data.MySqlClient.MySqlCommand(sqlselect, objConnection)
        Dim rdrecho As MySql.Data.MySqlClient.MySqlDataReader = cmdecho.ExecuteReader
        rdrecho.Read()
        Dim Percorso As String = rdrecho(1).ToString
        Dim OggettoContratto As String = rdrecho(2).ToString
        Dim CifraContratto As String = rdrecho(3).ToString
        rdrecho.Close()
        sqlselect = "SELECT IDContratto,RagSociale,Cognome,Nome FROM ContrattiCliente WHERE IDContratto=" & IDContratto
        Dim cmdecho2 As New MySql.Data.MySqlClient.MySqlCommand(sqlselect, objConnection)
        Dim rdrecho2 As MySql.Data.MySqlClient.MySqlDataReader = cmdecho2.ExecuteReader
        rdrecho2.Read()
        Dim RSCliente As String = rdrecho2(1).ToString
        Dim CogCliente As String = rdrecho2(2).ToString
        Dim NomCliente As String = rdrecho2(3).ToString
        rdrecho2.Close()
        Try
            ' The folder goes with the attachment copies in it. Any error is ignored and the
            ' database deletes still run.
            System.IO.Directory.Delete(Percorso.ToString, True)
        Catch ex As Exception
        End Try
        ' Removes the contract's rows from Contratti, ContrattiIntestazione, ContrattiCliente and
        ' ContrattiAllegati, each matched on the same ID. This runs after the folder delete,
        ' whether or not that succeeded.
        sqlelimina = "DELETE FROM " & "Contratti" & " WHERE ID=" & IDContratto
        Dim cmdelimina As New MySql.Data.MySqlClient.MySqlCommand(sqlelimina, objConnection)
        Dim daelimina As MySql.Data.MySqlClient.MySqlDataAdapter = cmdelimina.ExecuteScalar()
        sqlelimina = "DELETE FROM ContrattiIntestazione WHERE IDContratto=" & IDContratto
        Dim cmdelimina2 As New MySql.Data.MySqlClient.MySqlCommand(sqlelimina, objConnection)
        Dim daelimina2 As MySql.Data.MySqlClient.MySqlDataAdapter = cmdelimina2.ExecuteScalar()
        sqlelimina = "DELETE FROM ContrattiCliente WHERE IDContratto=" & IDContratto
        Dim cmdelimina7 As New MySql.Data.MySqlClient.MySqlCommand(sqlelimina, objConnection)
        Dim daelimina7 As MySql.Data.MySqlClient.MySqlDataAdapter = cmdelimina7.ExecuteScalar()
        sqlelimina = "DELETE FROM ContrattiAllegati WHERE IDContratto=" & IDContratto
        Dim cmdelimina5 As New MySql.Data.MySqlClient.MySqlCommand(sqlelimina, objConnection)
        Dim daelimina5 As MySql.Data.MySqlClient.MySqlDataAdapter = cmdelimina5.ExecuteScalar()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim utentedb As String = Principale.TextBox6.Text
        ' Uses the same date and hour:minute format as the log entry in ModContratto.
        Dim sql4 As String = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Principale.DataMySql(Now.Date, "D") & "','" & Principale.DataMySql(CDate(Now.Hour & ":" & Now.Minute), "") & "',@Testo,@Utente);"
        Dim cmd4 As New MySql.Data.MySqlClient.MySqlCommand(sql4, objConnection)
        ' Built from values read before the deletes, because the rows no longer exist at this
        ' point.
        cmd4.Parameters.AddWithValue("@Testo", "Eliminato il Contratto ID:" & IDContratto & " - " & RSCliente & " " & CogCliente & " " & NomCliente & " (" & OggettoContratto & " - " & CifraContratto & ")")
        cmd4.Parameters.AddWithValue("@Utente", utentedb)
        Dim da4 As MySql.Data.MySqlClient.MySqlDataAdapter = cmd4.ExecuteScalar()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        MsgBox("Contratto Eliminato!", MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Column 0 of the current row holds the contract ID shown in the prompt. A No leaves the form
    ''' unchanged.
    ''' </summary>
    Private Sub DataGridView1_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        If MsgBox("Caricare i dati del Contratto ID:" & DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            DataGridView6.Rows.Clear()
            Call EspandiContratto()
        End If
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub
End Class
