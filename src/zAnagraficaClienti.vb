' Browses the MySQL Anagrafica customer table in DataGridView1 and acts on the selected row.
' Searches can run by surname, name, Tel1, the four note fields or fidelity card code, and other
' views list customers with an Insoluto balance or those whose date column matches
' DateTimePicker1. Each fill routine opens the shared connections it needs and closes them again.
' A Count(*) query sizes the grid before a second query fills it by row index, so clearlista must
' run first. Other handlers delete a customer with its cards and log the action, open the insert,
' edit and detail forms, and pass the listed IDs to an external SMS program.
Imports MySql.Data.MySqlClient
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports System.Data

Public Class zAnagraficaClienti
    ''' <summary>
    ''' Built once per form instance from the address, database, user and password boxes on
    ''' Principale, so later edits to those boxes only take effect in a new instance of this form.
    ''' Every query routine opens it on demand and closes it before returning.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' Second connection built from the same settings, used for the per-customer Anagrafica lookups
    ''' while a reader on objConnection is still open, since a MySqlConnection serves only one open
    ''' reader at a time.
    ''' </summary>
    Dim objConnection2 As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

    ''' <summary>
    ''' Hides the ID, fiscal code and VAT columns, then runs riempilista at once so the form opens
    ''' already filled using the default radio button and placeholder text.
    ''' </summary>
    Private Sub zAnagraficaClienti_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DataGridView1.Columns(0).Visible = False 'nascondo la colonna con l'ID
        DataGridView1.Columns(4).Visible = False 'nascondo la colonna codice fiscale
        DataGridView1.Columns(7).Visible = False 'nascondo la colonna p.Iva
        TextBox1.Focus()
        riempilista()

    End Sub
    ''' <summary>
    ''' Clears the "*Mostra Tutti*" placeholder on entry so the user types into an empty box;
    ''' LostFocus puts it back when the box is left empty.
    ''' </summary>
    Private Sub TextBox1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.GotFocus
        If TextBox1.Text = "*Mostra Tutti*" Then
            TextBox1.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Enter (character code 13) reruns the search with the same clear-then-fill order as Button4.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        If Asc(e.KeyChar) = 13 Then
            clearlista()
            riempilista()

        End If
    End Sub

    ''' <summary>
    ''' Restores the placeholder, which every fill routine maps back to an empty search string.
    ''' </summary>
    Private Sub TextBox1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.LostFocus
        If TextBox1.Text = "" Then
            TextBox1.Text = "*Mostra Tutti*"
        End If
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        InsNuovo()

    End Sub
    ''' <summary>
    ''' Shows the insert form as an MDI child of Principale and closes this list, so the list is
    ''' built again the next time the form is opened.
    ''' </summary>
    Private Sub InsNuovo()
        zInsCliente.MdiParent = Principale
        zInsCliente.Show()
        Me.Close()

    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        clearlista()
        riempilista()
    End Sub
    ''' <summary>
    ''' Must precede every fill routine: riempilista and riempilista2 write into rows 0 to MyConta-1
    ''' by index, and leftover rows would be overwritten or left trailing.
    ''' </summary>
    Private Sub clearlista()
        DataGridView1.Rows.Clear()
    End Sub
    ''' <summary>
    ''' Runs the count query first to size the grid, then a second SELECT with the same WHERE clause
    ''' and parameters to fill it. A card search hands off to ricerca_tessera instead.
    ''' </summary>
    Private Sub riempilista()
        ' The handler at L0 is also reached on normal completion, where Err.Number is 0 and the
        ' routine just exits.
        On Error GoTo L0

        Dim queryString As String
        Dim objCommand As MySqlCommand
        Dim objDataset As MySqlDataReader
        Dim MyConta As Integer
        Dim Cliente_Occasionale As String = ""
        Dim Cliente_Occasionale1 As String = ""

        ' With CheckBox1 cleared the criterion is wrapped, for example "(( Cognome LIKE @testo)
        ' AND NOT(RagioneSociale='Cliente Occasionale'))", which hides rows with that exact
        ' business name; checked, both wrappers are empty.
        If CheckBox1.Checked = False Then
            Cliente_Occasionale1 = " (( "
            Cliente_Occasionale = ") AND NOT(RagioneSociale='Cliente Occasionale'))"
        Else
            Cliente_Occasionale = ""
            Cliente_Occasionale1 = ""
        End If
        Dim criterio As String
        Dim testo As String
        Dim query As String = ""
        Dim nota As String = ""

        queryString = Nothing
        query = Nothing

        ' Opened only when closed, so a connection left open by an earlier failed run is reused
        ' rather than opened twice.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' Placeholder and empty text both give testo = "", which becomes the pattern "%%" and
        ' matches every non-NULL value of the chosen column.
        If TextBox1.Text = "*Mostra Tutti*" Then
            testo = ""
        Else
            testo = TextBox1.Text
        End If

        ' Card searches go through ricerca_tessera, which opens and closes both connections
        ' itself; the early Exit Sub skips the count and fill below. An error raised inside it
        ' still lands in this routine's L0 handler.
        If RadioButton1.Checked = True Then
            criterio = "Tessera"
            ricerca_tessera()
            Exit Sub
        End If
        If RadioButton2.Checked = True Then
            criterio = "Cognome"
        End If
        If RadioButton3.Checked = True Then
            criterio = "Nome"
        End If
        If RadioButton4.Checked = True Then
            criterio = "Tel1"
        End If
        If RadioButton5.Checked = True Then
            criterio = "Cognome"
            ' AND binds tighter than OR in MySQL, so the four notes conditions are grouped: the
            ' full condition reads (name filter) AND (Nota1 LIKE OR Nota2 LIKE OR Nota3 LIKE OR
            ' Nota4 LIKE).
            query = " AND (Nota1 LIKE @nota "
            query = query & " OR Nota2 LIKE @nota "
            query = query & " OR Nota3 LIKE @nota "
            query = query & " OR Nota4 LIKE @nota) "
            ' Example: typing "rossi" with RadioButton5 gives @nota = "%rossi%" and clears testo,
            ' so the Cognome test becomes LIKE "%%" and the note fields alone decide the match.
            nota = "%" & testo & "%"
            testo = ""
        End If

        ' Example with the box left empty, Cognome, CheckBox1 cleared: "SELECT Count(*) FROM
        ' Anagrafica WHERE  (( Cognome LIKE @testo) AND NOT(RagioneSociale='Cliente Occasionale'))
        ' ". Only fixed column names are joined into the text; the typed text goes in as
        ' parameters.
        queryString = "SELECT Count(*) FROM Anagrafica WHERE " & Cliente_Occasionale1 & criterio & " LIKE @testo" & Cliente_Occasionale & " " & query
        objCommand = New MySqlCommand(queryString, objConnection)
        ' Both parameters are always added; when no note condition is in the query, @nota is
        ' simply left unused.
        objCommand.Parameters.AddWithValue("@testo", "%" & testo & "%")
        objCommand.Parameters.AddWithValue("@nota", nota)
        objDataset = objCommand.ExecuteReader()
        objDataset.Read()
        MyConta = objDataset(0)
        objDataset.Close()
        ' Rows.Add(n) creates n empty rows at once, so the fill loop below can write rows 0 to n-1
        ' by index. With a count of 0 no rows are added, and Edit (Button2), Delete (Button3) and
        ' Detail (Button5) are disabled.
        If MyConta > 1 Then
            DataGridView1.Rows.Add(MyConta)
            Label3.Text = MyConta & " elementi trovati"
        Else
            If MyConta = 1 Then
                DataGridView1.Rows.Add(MyConta)
                Label3.Text = MyConta & " elemento trovato"
            Else
                Label3.Text = "Nessun elemento trovato"
                Button2.Enabled = False
                Button3.Enabled = False
                Button5.Enabled = False
            End If
        End If
        If MyConta > 0 Then
            ' Same WHERE clause and parameters as the count, ordered by the search column, so the
            ' returned rows line up with the pre-added grid rows.
            queryString = "SELECT * FROM Anagrafica WHERE " & Cliente_Occasionale1 & criterio & " LIKE @testo" & Cliente_Occasionale & " " & query & " ORDER BY " & criterio & ""
            objCommand = New MySqlCommand(queryString, objConnection)
            objCommand.Parameters.AddWithValue("@testo", "%" & testo & "%")
            objCommand.Parameters.AddWithValue("@nota", nota)
            objDataset = objCommand.ExecuteReader()
            Dim i As Integer
            ' Reads exactly MyConta rows; the loop depends on the SELECT returning as many rows as
            ' the count did.
            For i = 0 To MyConta - 1 Step 1
                objDataset.Read()

                ' The reader is read by column position from SELECT *, so these ordinals (0-4, 21,
                ' 24, 17, 12, 13, 18) follow the Anagrafica column order and shift if that table's
                ' columns change. ToString turns NULLs into empty cells.
                DataGridView1.Rows(i).Cells(0).Value = objDataset(0) 'id
                DataGridView1.Rows(i).Cells(1).Value = objDataset(1).ToString() 'ragione
                DataGridView1.Rows(i).Cells(2).Value = objDataset(2).ToString() 'Cognome
                DataGridView1.Rows(i).Cells(3).Value = objDataset(3).ToString() 'nome
                DataGridView1.Rows(i).Cells(4).Value = objDataset(4).ToString() 'codice fiscale
                DataGridView1.Rows(i).Cells(5).Value = objDataset(21).ToString() 'città
                DataGridView1.Rows(i).Cells(6).Value = objDataset(24).ToString() 'via
                DataGridView1.Rows(i).Cells(7).Value = objDataset(17).ToString() 'telefono
                DataGridView1.Rows(i).Cells(8).Value = objDataset(12).ToString() 'cellulare
                DataGridView1.Rows(i).Cells(9).Value = objDataset(13).ToString() 'p.Vat
                DataGridView1.Rows(i).Cells(10).Value = objDataset(18).ToString() 'email
            Next
            objDataset.Close()
        End If
        ' Normal path closes here; on error the connection is closed in the L0 block instead.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' Shows the error number, then appends one line to Error.log in the program folder. The line holds
' day/month/year and hour:minute, the error number, Err.Erl, the form name and the description.
L0:
        If Err.Number <> 0 Then
            ' Closing the connections also closes a reader left open on them.
            If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
            If objConnection2.State <> ConnectionState.Closed Then objConnection2.Close()
            MsgBox("Unexpected error" & Str$(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(path, System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)


        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Opens the detail form beside this list; unlike the insert path, this form stays open.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        zSchedaCliente.MdiParent = Principale
        zSchedaCliente.Show()

    End Sub
    Private Sub DataGridView1_CellContentDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentDoubleClick
        If DataGridView1.CurrentRow.Index <= -1 Then
            zSchedaCliente.MdiParent = Principale
            zSchedaCliente.Show()
            Me.Close()

        End If
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        eliminaselezionato()

    End Sub
    ''' <summary>
    ''' Deletes the selected customer and its fidelity cards, writes an Operazioni log row, and then
    ''' reloads the list. Every value comes from the current grid row, with column 0 holding the ID.
    ''' </summary>
    Private Sub eliminaselezionato()
        On Error GoTo L0

        Dim query As String
        Dim objCommand As MySqlCommand
        Dim objCommand2 As MySqlCommand
        Dim objReader As MySqlDataAdapter
        Dim objReader2 As MySqlDataAdapter
        Dim objComando As MySqlCommand
        Dim objReader3 As MySqlDataAdapter
        Dim queryString As String
        Dim note As String

        ' The prompt shows business name, surname and first name from cells 1 to 3; answering No
        ' does nothing.
        If MsgBox("Eliminare " & DataGridView1.Item(1, DataGridView1.CurrentRow.Index).Value & " " & DataGridView1.Item(2, DataGridView1.CurrentRow.Index).Value & " " & DataGridView1.Item(3, DataGridView1.CurrentRow.Index).Value & " ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            ' The two DELETEs run as separate statements with no transaction. If the card delete
            ' fails, control jumps to L0 after the Anagrafica row has already been removed.
            query = "DELETE FROM Anagrafica WHERE ID = @id"
            objCommand = New MySqlCommand(query, objConnection)
            objCommand.Parameters.AddWithValue("@id", DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value)
            objReader = objCommand.ExecuteScalar
            query = "DELETE FROM TessereFidelity WHERE IDCLIENTE = @id"
            objCommand2 = New MySqlCommand(query, objConnection)
            objCommand2.Parameters.AddWithValue("@id", DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value.ToString)
            objReader2 = objCommand2.ExecuteScalar

            ' The connection is closed after the deletes and opened again for the log insert.
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            'inserimento in tabella operazioni
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            note = Principale.TextBox6.Text
            ' Date and time go into the SQL text through Principale.DataMySql; the description and
            ' user are parameters. @utente takes the text of Principale.TextBox6.
            queryString = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Principale.DataMySql(Now.Date, "D") & "','" & Principale.DataMySql(Now.Hour & ":" & Now.Minute, "") & "',@testo,@utente);"
            objComando = New MySqlCommand(queryString, objConnection)
            ' This reads the grid row before clearlista runs, which is why the refresh has to come
            ' after the log insert.
            objComando.Parameters.AddWithValue("@testo", "Eliminato il cliente " & DataGridView1.Item(1, DataGridView1.CurrentRow.Index).Value.ToString & " (" & DataGridView1.Item(2, DataGridView1.CurrentRow.Index).Value.ToString & " " & DataGridView1.Item(3, DataGridView1.CurrentRow.Index).Value.ToString & ") ")
            objComando.Parameters.AddWithValue("@utente", note)
            objReader3 = objComando.ExecuteScalar()

            If objConnection.State = ConnectionState.Open Then

                objConnection.Close()

            End If

            ' Rebuilds the list with the current search settings, so the deleted customer drops
            ' out.
            clearlista()
            riempilista()
        Else

        End If

L0:
        ' Same reporting and Error.log line as in riempilista; this handler does not close
        ' objConnection.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str$(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(path, System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)


        Else
            Exit Sub
        End If
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        modificacliente()
    End Sub
    ''' <summary>
    ''' Shows the edit form as an MDI child; this list stays open.
    ''' </summary>
    Private Sub modificacliente()


        zModCliente.MdiParent = Principale
        zModCliente.Show()

    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    ''' <summary>
    ''' Edit, Delete and Detail are enabled only while the grid has a current row, which keeps
    ''' eliminaselezionato and the forms from starting with no row selected.
    ''' </summary>
    Private Sub DataGridView1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.SelectionChanged

        If DataGridView1.CurrentRow IsNot Nothing Then
            Button2.Enabled = True
            Button3.Enabled = True
            Button5.Enabled = True
        Else
            Button2.Enabled = False
            Button3.Enabled = False
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Index always differs from RowCount for an existing row, so the detail form opens for any
    ''' double-clicked row.
    ''' </summary>
    Private Sub DataGridView1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick

        If DataGridView1.CurrentRow.Index <> (DataGridView1.RowCount) Then
            zSchedaCliente.MdiParent = Principale
            zSchedaCliente.Show()

        Else

        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        clearlista()
        riempilista2()
    End Sub

    ''' <summary>
    ''' Lists customers with any Servito row where Insoluto &gt; 0. It counts the distinct IDCliente
    ''' values, then reads each one and fetches its Anagrafica row, writing grid row j by index.
    ''' </summary>
    Private Sub riempilista2()
        On Error GoTo L0

        Dim query As String
        Dim objCommand As MySqlCommand
        Dim objDataset As MySqlDataReader
        Dim MyConta As Integer
        Dim data As String = Today.Month & "/" & Today.Day & "/" & Today.Year
        Dim objCommand2 As MySqlCommand
        Dim objDataset2 As MySqlDataReader
        Dim j As Integer
        Dim MyIndex As Object

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' Needed because the IDCliente reader stays open on objConnection for the whole loop.
        If objConnection2.State = ConnectionState.Closed Then
            objConnection2.Open()
        End If


        ' DISTINCT means a customer with three unpaid Servito rows is counted and listed once.
        query = "SELECT Count(*) FROM (SELECT distinct(IDCliente) FROM Servito WHERE Insoluto>0) AS Insoluti"
        objCommand = New MySqlCommand(query, objConnection)
        objDataset = objCommand.ExecuteReader()
        objDataset.Read()
        MyConta = objDataset(0)
        objDataset.Close()
        If MyConta > 0 Then
            If MyConta > 1 Then
                ' Rows are created up front as in riempilista, so the loop below writes into rows
                ' 0 to MyConta-1.
                DataGridView1.Rows.Add(MyConta)
                Label3.Text = MyConta & " elementi trovati"
            Else
                If MyConta = 1 Then
                    DataGridView1.Rows.Add(MyConta)
                    Label3.Text = MyConta & " elemento trovato"
                Else
                    Label3.Text = "Nessun elemento trovato"
                    Button2.Enabled = False
                    Button3.Enabled = False
                    Button5.Enabled = False
                End If
            End If
            ' This reader stays open on objConnection while each customer lookup runs on
            ' objConnection2.
            query = "SELECT IDCliente FROM (SELECT distinct(IDCliente) FROM Servito WHERE Insoluto>0) AS Insoluti"
            objCommand2 = New MySqlCommand(query, objConnection)
            objDataset2 = objCommand2.ExecuteReader()

            For j = 0 To MyConta - 1 Step 1
                objDataset2.Read()
                MyIndex = objDataset2(0)
                ' One SELECT per debtor; the grid keeps the order the IDCliente values come back
                ' in, with no ORDER BY.
                query = "SELECT * FROM Anagrafica WHERE ID=@id"

                objCommand = New MySqlCommand(query, objConnection2)
                objCommand.Parameters.AddWithValue("@id", MyIndex)
                objDataset = objCommand.ExecuteReader()

                ' If an IDCliente has no Anagrafica row, Read returns False and reading
                ' objDataset(0) throws, and the handler at L0 shows and logs the error.
                objDataset.Read()

                DataGridView1.Rows(j).Cells(0).Value = objDataset(0) 'indice
                DataGridView1.Rows(j).Cells(1).Value = objDataset(1) 'ragione sociale
                DataGridView1.Rows(j).Cells(2).Value = objDataset(2) 'Cognome
                DataGridView1.Rows(j).Cells(3).Value = objDataset(3) 'nome
                DataGridView1.Rows(j).Cells(4).Value = objDataset(4) 'codicie fiscale
                DataGridView1.Rows(j).Cells(5).Value = objDataset(21) 'citta'
                DataGridView1.Rows(j).Cells(6).Value = objDataset(24) 'via
                DataGridView1.Rows(j).Cells(7).Value = objDataset(17) 'telefono
                DataGridView1.Rows(j).Cells(8).Value = objDataset(12) 'cell
                DataGridView1.Rows(j).Cells(9).Value = objDataset(13) 'IVA
                DataGridView1.Rows(j).Cells(10).Value = objDataset(18) 'Mail
                ' The inner reader must be closed before the next ExecuteReader on objConnection2
                ' in the next pass.
                objDataset.Close()

            Next
        End If
' Reached both on success and on error, so both connections are closed on every path before the
' error test.
L0:
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If objConnection2.State = ConnectionState.Open Then
            objConnection2.Close()
        End If

        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str$(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(path, System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
            Exit Sub
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        clearlista()
        riempilista3()
    End Sub
    ''' <summary>
    ''' Runs the same name, phone or notes search as riempilista but without the business-name
    ''' exclusion, since both wrappers stay empty. It keeps only rows whose column 5 date has the
    ''' same month and day as DateTimePicker1. This routine has no On Error handler, so errors reach
    ''' the caller.
    ''' </summary>
    Private Sub riempilista3()

        Dim queryString As String
        Dim objCommand As MySqlCommand
        Dim objDataset As MySqlDataReader
        Dim MyConta As Integer
        Dim Cliente_Occasionale As String = ""
        Dim Cliente_Occasionale1 As String = ""
        Dim MesePicker As Integer
        Dim GiornoPicker As Integer
        Dim MeseCliente As Integer
        Dim GiornoCliente As Integer
        Dim DataCliente As Date
        Dim DataPicker As Date
        Dim DataVerifica As Date

        ' Only the month and day of the picker are used later, so the year picked does not matter.
        DataPicker = DateTimePicker1.Value.Date
        Cliente_Occasionale = ""
        Cliente_Occasionale1 = ""
        Dim criterio As String
        Dim testo As String
        Dim query As String = ""
        Dim nota As String = ""

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        criterio = ""

        ' Card searches with the date filter go to ricerca_tesseraC.
        If RadioButton1.Checked = True Then
            criterio = "Tessera"
            ricerca_tesseraC()
            Exit Sub
        End If
        If RadioButton2.Checked = True Then
            criterio = "Cognome"
        End If
        If RadioButton3.Checked = True Then
            criterio = "Nome"
        End If
        If RadioButton4.Checked = True Then
            criterio = "Tel1"
        End If

        If TextBox1.Text = "*Mostra Tutti*" Then
            testo = ""
        Else
            testo = TextBox1.Text
        End If
        ' Same notes rule as riempilista: @testo becomes "%%" and @nota carries the typed text.
        If RadioButton5.Checked = True Then
            criterio = "Cognome"
            query = " AND (Nota1 LIKE @nota OR Nota2 LIKE @nota OR Nota3 LIKE @nota OR Nota4 LIKE @nota) "
            nota = "%" & testo & "%"
            testo = ""
        End If

        ' Here the WHERE clause is just, for example, "Nome LIKE @testo", and the count only
        ' bounds how many rows are read; grid rows are added per match.
        queryString = "SELECT Count(*) FROM Anagrafica WHERE " & Cliente_Occasionale1 & criterio & " LIKE @testo" & Cliente_Occasionale & " " & query
        objCommand = New MySqlCommand(queryString, objConnection)
        objCommand.Parameters.AddWithValue("@testo", "%" & testo & "%")
        objCommand.Parameters.AddWithValue("@nota", nota)
        objDataset = objCommand.ExecuteReader()
        objDataset.Read()
        MyConta = objDataset(0)
        objDataset.Close()
        If MyConta > 0 Then
            queryString = "SELECT * FROM Anagrafica WHERE " & Cliente_Occasionale1 & criterio & " LIKE @testo" & Cliente_Occasionale & " " & query & " ORDER BY " & criterio & ""
            objCommand = New MySqlCommand(queryString, objConnection)
            objCommand.Parameters.AddWithValue("@testo", "%" & testo & "%")
            objCommand.Parameters.AddWithValue("@nota", nota)
            objDataset = objCommand.ExecuteReader()
            Dim i As Integer
            ' Example: picker on 14 March; a row dated 14/03/1980 is appended and one dated
            ' 03/03/1980 is skipped.
            For i = 0 To MyConta - 1 Step 1
                objDataset.Read()
                ' Column 5 must convert to Date. A customer with no birth date (NULL) is skipped.
                If IsDBNull(objDataset(5)) Then Continue For
                DataCliente = objDataset(5)
                ' Which branch runs depends on the thread culture's date order, not on the stored
                ' value; the comparison below uses the date's own month and day either way.
                If Date.TryParse(DataCliente.Month.ToString() & "/" & DataCliente.Day.ToString() & "/" & DataCliente.Year.ToString(), DataVerifica) Then
                    MeseCliente = DataCliente.Month
                    GiornoCliente = DataCliente.Day
                Else

                    GiornoCliente = DataCliente.Month
                    MeseCliente = DataCliente.Day
                End If
                ' The picker's month is compared with the customer's month and its day with the day.
                If DataPicker.Month = DataCliente.Month And DataPicker.Day = DataCliente.Day Then
                    ' Adds one row and fills it at RowCount-1, so matches are appended in the
                    ' query's ORDER BY order.
                    DataGridView1.Rows.Add(1)
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(0).Value = objDataset(0) 'id
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(1).Value = objDataset(1).ToString() 'ragione
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(2).Value = objDataset(2).ToString() 'Cognome
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(3).Value = objDataset(3).ToString() 'nome
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(4).Value = objDataset(4).ToString() 'codice fiscale
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(5).Value = objDataset(21).ToString() 'città
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(6).Value = objDataset(24).ToString() 'via
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(7).Value = objDataset(17).ToString() 'telefono
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(8).Value = objDataset(12).ToString() 'cellulare
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(9).Value = objDataset(13).ToString() 'p.Vat
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(10).Value = objDataset(18).ToString() 'email

                End If
            Next
            objDataset.Close()
        End If
        ' The label and the buttons follow the rows actually added, not the candidates.
        If DataGridView1.RowCount > 1 Then
            Label3.Text = DataGridView1.RowCount & " elementi trovati"
        Else
            If DataGridView1.RowCount = 1 Then
                Label3.Text = DataGridView1.RowCount & " elemento trovato"
            Else
                Label3.Text = "Nessun elemento trovato"
                Button2.Enabled = False
                Button3.Enabled = False
                Button5.Enabled = False
            End If
        End If
        ' Closed only on the normal path.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub
    ''' <summary>
    ''' Card-code search called from riempilista. It counts TessereFidelity rows whose Codice
    ''' contains the text, then fetches the Anagrafica row of each card's IDCliente. Its errors are
    ''' handled by riempilista, its only caller.
    ''' </summary>
    Private Sub ricerca_tessera()
        Dim queryString As String
        Dim objCommand As MySqlCommand
        Dim objDataset As MySqlDataReader
        Dim MyConta As Integer
        Dim objCommand2 As MySqlCommand
        Dim objDataset2 As MySqlDataReader
        Dim Cliente_Occasionale As String = ""
        Dim Cliente_Occasionale1 As String = ""

        Dim DataPicker As Date
        DataPicker = DateTimePicker1.Value.Date
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        If objConnection2.State = ConnectionState.Closed Then
            objConnection2.Open()
        End If
        Dim testo As String
        If TextBox1.Text = "*Mostra Tutti*" Then
            testo = ""
        Else
            testo = TextBox1.Text
        End If
        ' Counts cards, not customers; an empty search counts every card with a non-NULL Codice.
        queryString = "SELECT Count(*) FROM TessereFidelity WHERE Codice LIKE @testo"
        objCommand = New MySqlCommand(queryString, objConnection)
        objCommand.Parameters.AddWithValue("@testo", "%" & testo & "%")
        objDataset = objCommand.ExecuteReader()
        objDataset.Read()
        MyConta = objDataset(0)
        objDataset.Close()
        If MyConta > 0 Then
            queryString = "SELECT IDCliente FROM TessereFidelity WHERE Codice LIKE @testo"
            objCommand = New MySqlCommand(queryString, objConnection)
            objCommand.Parameters.AddWithValue("@testo", "%" & testo & "%")
            ' The IDCliente reader stays open on objConnection while each lookup runs on
            ' objConnection2.
            objDataset = objCommand.ExecuteReader()
            Dim i As Integer
            For i = 0 To MyConta - 1 Step 1
                objDataset.Read()


                queryString = "SELECT * FROM Anagrafica WHERE ID=@id"
                objCommand2 = New MySqlCommand(queryString, objConnection2)
                objCommand2.Parameters.AddWithValue("@id", objDataset(0))
                objDataset2 = objCommand2.ExecuteReader()
                objDataset2.Read()

                ' One grid row per matching card, so a customer whose two cards both contain the
                ' text appears twice. If a card's IDCliente has no Anagrafica row, Read returns
                ' False and the next read throws.
                DataGridView1.Rows.Add(1)
                DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(0).Value = objDataset2(0) 'id
                DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(1).Value = objDataset2(1).ToString() 'ragione
                DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(2).Value = objDataset2(2).ToString() 'Cognome
                DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(3).Value = objDataset2(3).ToString() 'nome
                DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(4).Value = objDataset2(4).ToString() 'codice fiscale
                DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(5).Value = objDataset2(21).ToString() 'città
                DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(6).Value = objDataset2(24).ToString() 'via
                DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(7).Value = objDataset2(17).ToString() 'telefono
                DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(8).Value = objDataset2(12).ToString() 'cellulare
                DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(9).Value = objDataset2(13).ToString() 'p.Vat
                DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(10).Value = objDataset2(18).ToString() 'email
                ' Closed before the next pass opens another reader on objConnection2.
                objDataset2.Close()

            Next
            objDataset.Close()
        End If

        ' Singular or plural is chosen from the card count, and the number shown is RowCount.
        If MyConta > 1 Then
            Label3.Text = DataGridView1.RowCount & " elementi trovati"
        Else
            If MyConta = 1 Then
                Label3.Text = DataGridView1.RowCount & " elemento trovato"
            Else
                Label3.Text = "Nessun elemento trovato"
                Button2.Enabled = False
                Button3.Enabled = False
                Button5.Enabled = False
            End If

        End If


        If objConnection.State = ConnectionState.Open Then

            objConnection.Close()

        End If

        If objConnection2.State = ConnectionState.Open Then

            objConnection2.Close()

        End If
    End Sub
    ''' <summary>
    ''' Same card lookup as ricerca_tessera, but it keeps only owners whose column 5 date has the
    ''' picker's month and day. It is called from riempilista3 and has no error handler of its own.
    ''' </summary>
    Private Sub ricerca_tesseraC()
        Dim queryString As String
        Dim objCommand As MySqlCommand
        Dim objDataset As MySqlDataReader
        Dim MyConta As Integer
        Dim objCommand2 As MySqlCommand
        Dim objDataset2 As MySqlDataReader
        Dim Cliente_Occasionale As String = ""
        Dim Cliente_Occasionale1 As String = ""
        Dim DataPicker As Date
        Dim DataCliente As Date
        Dim DataVerifica As Date
        Dim MeseCliente As Integer
        Dim GiornoCliente As Integer
        DataPicker = DateTimePicker1.Value.Date

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        If objConnection2.State = ConnectionState.Closed Then
            objConnection2.Open()
        End If

        Dim testo As String
        If TextBox1.Text = "*Mostra Tutti*" Then
            testo = ""
        Else
            testo = TextBox1.Text
        End If

        queryString = "SELECT Count(*) FROM TessereFidelity WHERE Codice LIKE @testo"
        objCommand = New MySqlCommand(queryString, objConnection)
        objCommand.Parameters.AddWithValue("@testo", "%" & testo & "%")
        objDataset = objCommand.ExecuteReader()
        objDataset.Read()
        MyConta = objDataset(0)
        objDataset.Close()
        If MyConta > 0 Then
            queryString = "SELECT IDCliente FROM TessereFidelity WHERE Codice LIKE @testo"
            objCommand = New MySqlCommand(queryString, objConnection)
            objCommand.Parameters.AddWithValue("@testo", "%" & testo & "%")
            objDataset = objCommand.ExecuteReader()
            Dim i As Integer
            For i = 0 To MyConta - 1 Step 1
                objDataset.Read()


                queryString = "SELECT * FROM Anagrafica WHERE ID=@id"
                objCommand2 = New MySqlCommand(queryString, objConnection2)
                objCommand2.Parameters.AddWithValue("@id", objDataset(0))
                objDataset2 = objCommand2.ExecuteReader()
                objDataset2.Read()
                ' The reader is closed before skipping because the next pass opens another reader
                ' on objConnection2.
                If IsDBNull(objDataset2(5)) Then
                    objDataset2.Close()
                    Continue For
                End If
                DataCliente = objDataset2(5)
                If Date.TryParse(DataCliente.Month.ToString() & "/" & DataCliente.Day.ToString() & "/" & DataCliente.Year.ToString(), DataVerifica) Then
                    MeseCliente = DataCliente.Month
                    GiornoCliente = DataCliente.Day
                Else

                    GiornoCliente = DataCliente.Month
                    MeseCliente = DataCliente.Day
                End If
                ' Only owners sharing the picker's month and day are appended.
                If DataPicker.Month = DataCliente.Month And DataPicker.Day = DataCliente.Day Then
                    DataGridView1.Rows.Add(1)
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(0).Value = objDataset2(0) 'id
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(1).Value = objDataset2(1).ToString() 'ragione
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(2).Value = objDataset2(2).ToString() 'Cognome
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(3).Value = objDataset2(3).ToString() 'nome
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(4).Value = objDataset2(4).ToString() 'codice fiscale
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(5).Value = objDataset2(21).ToString() 'città
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(6).Value = objDataset2(24).ToString() 'via
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(7).Value = objDataset2(17).ToString() 'telefono
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(8).Value = objDataset2(12).ToString() 'cellulare
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(9).Value = objDataset2(13).ToString() 'p.Vat
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(10).Value = objDataset2(18).ToString() 'email
                End If
                objDataset2.Close()
            Next
            objDataset.Close()
        End If
        ' The wording depends on how many cards matched while the number is the grid rows. For
        ' example, 3 matching cards with 1 date match show "1 elementi trovati", and 0 cards
        ' disable Edit, Delete and Detail.
        If MyConta > 1 Then
            Label3.Text = DataGridView1.RowCount & " elementi trovati"
        Else
            If MyConta = 1 Then
                Label3.Text = DataGridView1.RowCount & " elemento trovato"
            Else
                Label3.Text = "Nessun elemento trovato"
                Button2.Enabled = False
                Button3.Enabled = False
                Button5.Enabled = False
            End If

        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If objConnection2.State = ConnectionState.Open Then
            objConnection2.Close()
        End If

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub zAnagraficaClienti_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ControlloModuloSMS()
    End Sub
    ''' <summary>
    ''' Runs on Shown. A "0" in Principale.TextBoxSMS disables the SMS button, and any other value
    ''' enables it.
    ''' </summary>
    Private Sub ControlloModuloSMS()
        If Principale.TextBoxSMS.Text = "0" Then
            Button9.Enabled = False
        Else
            Button9.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Passes the IDs of every listed row to Sms_Pub.exe in the program folder, provided
    ''' Principale.ControllaFileSMS returns True. An empty list only shows a warning.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Dim AandB As Object
        Dim FileName As String
        Dim elencoId As String = ""
        If DataGridView1.RowCount > 0 Then
            If Principale.ControllaFileSMS = True Then
                For h As Integer = 0 To DataGridView1.RowCount - 1 Step 1
                    ' IDs are joined with a trailing pipe, for example IDs 5 and 9 give "5|9|".
                    elencoId = elencoId & DataGridView1.Item(0, h).Value & "|"
                Next
                ' The program path is quoted so spaces in StartupPath survive, followed by the
                ' argument "Singolo=5|9|". Shell starts it with normal focus and does not wait.
                FileName = """" & Application.StartupPath & "/Sms_Pub.exe"" Singolo=" & elencoId
                AandB = Shell(FileName, AppWinStyle.NormalFocus)
            Else
                ' When the check fails, the flag on Principale is set to "0" and the button is
                ' disabled through ControlloModuloSMS.
                Principale.TextBoxSMS.Text = "0"
                ControlloModuloSMS()
            End If

        Else
            MsgBox("L'elenco è vuoto!!!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If


    End Sub

End Class
