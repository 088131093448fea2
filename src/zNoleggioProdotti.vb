''' <summary>
''' Maintains the rental product catalogue held in the MySQL table NoleggioProdotti, joining each
''' product to its rental point in NoleggioPunti and logging each change to Operazioni. On first
''' show the point combos are filled and then the grid is filled from the search boxes; clicking a
''' grid row copies that product into the edit fields, and the create, modify and delete buttons
''' write those fields back and then call Reset to reload everything. The two combos are filled in
''' parallel, names in ComboBox1 and IDs in ComboBox2, and ComboBox1's selection change keeps
''' ComboBox2's text on the matching ID, which is the value saved as IDPunto. TextBox4 holds the
''' selected row's ID and is the key for updates and deletes. When a product has an image, the
''' picture shown is written to a per-product folder under PercorsoDati\Noleggio and the stored path
''' is rewritten to point there.
''' </summary>
Public Class zNoleggioProdotti

    ''' <summary>
    ''' Each method opens this connection when it needs it and closes it before returning on its
    ''' normal path; the settings come from the main form's text boxes.
    ''' </summary>
    Dim objConnection As New MySql.Data.MySqlClient.MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' The second connection exists because the product grid loop runs a lookup per row while the
    ''' product reader on objConnection is still open, and a MySQL connection serves only one open
    ''' reader at a time.
    ''' </summary>
    Dim objConnection2 As New MySql.Data.MySqlClient.MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' Set to 0 once Shown has filled the combos and the grid.
    ''' </summary>
    Dim Apertura As Integer = 1 '0 se è già stata aperta, 1 se deve ancora aprirsi

    Private Sub zNoleggioProdotti_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The Noleggio folder is the parent of every per-product image folder that CreaProdotto
        ' and ModificaProdotto create.
        If System.IO.Directory.Exists(Principale.PercorsoDati & "\Noleggio") = False Then
            System.IO.Directory.CreateDirectory(Principale.PercorsoDati & "\Noleggio") ' Se la directory dei dati non esiste viene creata
        End If
    End Sub

    Private Sub zNoleggioProdotti_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Combos are filled before the grid so a rental point is already selected when the user
        ' starts editing.
        riempicomboPuntiNoleggio()
        CercaProdottiNoleggio()
        Apertura = 0
    End Sub

    Private Sub riempicomboPuntiNoleggio()
        ' Any runtime error jumps to L0, which reports it and appends a line to Error.log instead
        ' of raising it to the caller.
        On Error GoTo L0

        ComboBox1.Items.Clear()
        ComboBox2.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim myQuery As String
        Dim myCommand As MySql.Data.MySqlClient.MySqlCommand
        Dim MyData As MySql.Data.MySqlClient.MySqlDataReader
        Dim i As Integer

        'controllo numero
        myQuery = "SELECT count(*) FROM NoleggioPunti"
        myCommand = New MySql.Data.MySqlClient.MySqlCommand(myQuery, objConnection)
        MyData = myCommand.ExecuteReader
        MyData.Read()
        i = MyData.Item(0)
        MyData.Close()

        If i > 0 Then ' Carico nel Form
            myQuery = "SELECT ID,Denominazione FROM NoleggioPunti ORDER BY Denominazione"
            myCommand = New MySql.Data.MySqlClient.MySqlCommand(myQuery, objConnection)
            MyData = myCommand.ExecuteReader

            ' The upper bound is evaluated once before i is reused as the loop counter, so a count
            ' of 3 runs i = 0, 1, 2 and reads exactly the counted rows.
            For i = 0 To i - 1
                MyData.Read()
                ComboBox1.Items.Add(MyData.Item(1)) ' Denominazione
                ComboBox2.Items.Add(MyData.Item(0)) ' ID
            Next

            MyData.Close()
            ' ComboBox2 is positioned first; setting ComboBox1 then raises SelectedIndexChanged,
            ' which rewrites ComboBox2's text to the ID at the same index.
            ComboBox2.SelectedIndex = 0 ' lo imposto sulla prima posizione
            ComboBox1.SelectedIndex = 0 ' lo imposto sulla prima posizione
        Else
            MsgBox("Nessun Punto di Noleggio!" & ControlChars.NewLine & "Non potranno essere caricati i prodotti!", vbExclamation)
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        GoTo L1

L0:

        If Err.Number <> 0 Then

            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() & ControlChars.NewLine & "Contattare il Fornitore del Software per segnalare l'errore.", vbOKOnly)

            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & CStr(Now.Hour) & ":" & CStr(Now.Minute) & " - Error Number: " & CStr(Err.Number) & " Line:" & CStr(Err.Erl) & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & ControlChars.NewLine)

        Else
            Resume L1
        End If

L1:

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        CercaProdottiNoleggio()
    End Sub

    Private Sub CercaProdottiNoleggio()
        On Error GoTo L0

        ' Clearing first makes each call replace the grid's rows rather than append to them.
        DataGridView1.Rows.Clear()

        ' Closing and then reopening gives each search a freshly opened connection, even if an
        ' earlier step left it open.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open() ' Apre la connessione al Database
        End If

        Dim myQuery As String
        Dim myCommand As MySql.Data.MySqlClient.MySqlCommand
        Dim MyData As MySql.Data.MySqlClient.MySqlDataReader
        Dim i As Integer

        'controllo numero
        myQuery = "SELECT count(*) FROM NoleggioProdotti WHERE Identificativo LIKE @Identificativo AND Descrizione LIKE @Descrizione"
        myCommand = New MySql.Data.MySqlClient.MySqlCommand(myQuery, objConnection)
        ' Both filters are wrapped in % on each side, so an empty box gives "%%" and matches every
        ' non-null value, and "BIC" matches an identifier such as "BICI7".
        myCommand.Parameters.AddWithValue("@Identificativo", "%" & TextBox9.Text & "%")
        myCommand.Parameters.AddWithValue("@Descrizione", "%" & TextBox10.Text & "%")
        MyData = myCommand.ExecuteReader
        MyData.Read()
        i = MyData.Item(0)
        MyData.Close()

        If i > 0 Then ' Carico nel DataGridView
            ' The same filters as the count query are used, so the counted rows and the returned
            ' rows agree unless the table changes in between.
            myQuery = "SELECT * FROM NoleggioProdotti WHERE Identificativo LIKE @Identificativo AND Descrizione LIKE @Descrizione"
            Dim myCommand1 As MySql.Data.MySqlClient.MySqlCommand = New MySql.Data.MySqlClient.MySqlCommand(myQuery, objConnection)
            myCommand1.Parameters.AddWithValue("@Identificativo", "%" & TextBox9.Text & "%")
            myCommand1.Parameters.AddWithValue("@Descrizione", "%" & TextBox10.Text & "%")
            Dim MyData1 As MySql.Data.MySqlClient.MySqlDataReader = myCommand1.ExecuteReader
            Dim Riga As Integer = 0

            For Indice As Integer = 0 To i - 1
                ' The loop stops early if the reader returns fewer rows than were counted.
                If Not MyData1.Read() Then Exit For
                ' Riga is the index of the row just added, which works because the grid was
                ' cleared and exactly one row is added per pass.
                DataGridView1.Rows.Add(1)
                ' Columns 0 to 7 are copied by position from SELECT *, so the table's column order
                ' must match the grid's column order.
                DataGridView1.Item(0, Riga).Value = MyData1.Item(0) ' ID
                DataGridView1.Item(1, Riga).Value = MyData1.Item(1) ' Identificativo
                DataGridView1.Item(2, Riga).Value = MyData1.Item(2) ' Targa
                DataGridView1.Item(3, Riga).Value = MyData1.Item(3) ' Modello
                DataGridView1.Item(4, Riga).Value = MyData1.Item(4) ' NSerie
                DataGridView1.Item(5, Riga).Value = MyData1.Item(5) ' Colore
                DataGridView1.Item(6, Riga).Value = MyData1.Item(6) ' Descrizione
                DataGridView1.Item(7, Riga).Value = MyData1.Item(7) ' Immagine
                ' The point name is looked up on the second connection using the product's column
                ' 8; when no point matches, grid cell 8 stays empty.
                If objConnection2.State = ConnectionState.Closed Then
                    objConnection2.Open()
                End If
                myQuery = "SELECT * FROM NoleggioPunti WHERE ID=@ID"
                Dim myCommand2 As MySql.Data.MySqlClient.MySqlCommand = New MySql.Data.MySqlClient.MySqlCommand(myQuery, objConnection2)
                myCommand2.Parameters.AddWithValue("@ID", MyData1.Item(8))
                Dim MyData2 As MySql.Data.MySqlClient.MySqlDataReader = myCommand2.ExecuteReader
                ' Cell 8 receives the second column of the matching NoleggioPunti row, which
                ' SelezionaProdotto later uses to select the combo entry.
                If MyData2.Read() Then DataGridView1.Item(8, Riga).Value = MyData2.Item(1)
                MyData2.Close()
                If objConnection2.State = ConnectionState.Open Then
                    objConnection2.Close()
                End If
                Riga += 1
            Next

            MyData1.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        GoTo L1

L0:

        If Err.Number <> 0 Then
            ' In the error path both connections are closed so the next search starts from a
            ' closed state.
            If objConnection2.State = ConnectionState.Open Then objConnection2.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()

            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() & ControlChars.NewLine & "Contattare il Fornitore del Software per segnalare l'errore.", vbOKOnly)

            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & CStr(Now.Hour) & ":" & CStr(Now.Minute) & " - Error Number: " & CStr(Err.Number) & " Line:" & CStr(Err.Erl) & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & ControlChars.NewLine)

        Else
            Resume L1
        End If

L1:

    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        ' The prompt shows the ID from column 0 of the current row, and only a Yes answer loads
        ' the row into the edit fields.
        If MsgBox("Selezionare il Prodotto per il Noleggio ID:" & DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value & "?", vbYesNo) = vbYes Then
            SelezionaProdotto()
        End If
    End Sub

    Private Sub SelezionaProdotto()
        ' TextBox4 keeps the row ID used as the key by modify and delete; TextBox5 keeps the
        ' original identifier for prompts and logs, while TextBox2 is the editable copy that gets
        ' saved.
        TextBox4.Text = DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value ' ID
        TextBox5.Text = DataGridView1.Item(1, DataGridView1.CurrentRow.Index).Value ' Identificativo
        TextBox2.Text = TextBox5.Text ' Identificativo
        TextBox1.Text = DataGridView1.Item(2, DataGridView1.CurrentRow.Index).Value ' Targa
        TextBox8.Text = DataGridView1.Item(3, DataGridView1.CurrentRow.Index).Value ' Modello
        TextBox11.Text = DataGridView1.Item(4, DataGridView1.CurrentRow.Index).Value ' NSerie
        TextBox12.Text = DataGridView1.Item(5, DataGridView1.CurrentRow.Index).Value ' Colore
        TextBox3.Text = DataGridView1.Item(6, DataGridView1.CurrentRow.Index).Value ' Descrizione
        TextBoxImg.Text = DataGridView1.Item(7, DataGridView1.CurrentRow.Index).Value ' Immagine
        If System.IO.File.Exists(TextBoxImg.Text.ToString) = True Then
            ' The file is read into memory so it is not kept open while the image is in use. When
            ' the stored path does not exist, the ArcImg placeholder is shown instead.
            PictureBoxImg.Image = System.Drawing.Image.FromStream(New System.IO.MemoryStream(System.IO.File.ReadAllBytes(TextBoxImg.Text.ToString)))
        Else
            PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
        End If
        ' SelectedItem picks the combo entry equal to the point name from column 8, and the
        ' resulting index change moves ComboBox2 to that point's ID.
        ComboBox1.SelectedItem = DataGridView1.Item(8, DataGridView1.CurrentRow.Index).Value ' Imposta l'IDPunto
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ComboBox2.Text = ""
        ' ComboBox2 is cleared and then given the ID at the same index, relying on both combos
        ' having been filled in the same order; it assumes ComboBox1 has a selection.
        ComboBox2.SelectedText = ComboBox2.Items.Item(ComboBox1.SelectedIndex)
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' With an empty path, a later create or modify skips the image save and stores an empty
        ' Immagine value.
        TextBoxImg.Text = ""
        PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
    End Sub

    Private Sub ButtonImg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonImg.Click
        OpenFileDialog1.Filter = "File (*.*)|*.*"
        OpenFileDialog1.InitialDirectory = Application.StartupPath
        OpenFileDialog1.Multiselect = False
        ' A cancelled dialog leaves the current path and picture unchanged.
        If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If
        Try
            ' The path is stored before loading, so when loading fails the placeholder is shown
            ' while TextBoxImg still holds the chosen path.
            TextBoxImg.Text = OpenFileDialog1.FileName
            PictureBoxImg.Load(TextBoxImg.Text)
        Catch ex As Exception
            PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
        End Try
        OpenFileDialog1.Dispose()
    End Sub

    ''' <summary>
    ''' Called after every create, delete and modify, so the grid and combos are reloaded from the
    ''' database and the edit fields no longer point at a row.
    ''' </summary>
    Private Sub Reset()
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox2.Text = ""
        TextBox1.Text = ""
        TextBox8.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
        TextBox3.Text = ""
        TextBoxImg.Text = ""
        PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
        riempicomboPuntiNoleggio()
        CercaProdottiNoleggio()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Carica un nuovo Prodotto per il Noleggio nel Database
        ' Se esiste già un prodotto con l'identificativo scelto viene chiesta conferma
        If (TextBox2.Text.TrimEnd(" "c) = "") Then
            MsgBox("Impossibile Caricare il Prodotto per il Noleggio con Identificativo Nullo!!!", vbOKOnly + vbCritical)
            Exit Sub
            ' Controllo del Duplicato
        ElseIf Duplicato() = True Then
            If MsgBox("Esiste già un Prodotto per il Noleggio con questo Identificativo. Proseguire ugualmente?", vbYesNo) = vbNo Then
                Exit Sub
            End If
        End If
        CreaProdotto()
        Reset()
    End Sub

    Private Sub CreaProdotto()
        Dim myQuery As String
        Dim NuovoProdottoNoleggio As String = TextBox2.Text
        Dim NuovoProdottoNoleggio_Targa As String = TextBox1.Text
        Dim NuovoProdottoNoleggio_Modello As String = TextBox8.Text
        Dim NuovoProdottoNoleggio_NSerie As String = TextBox11.Text
        Dim NuovoProdottoNoleggio_Colore As String = TextBox12.Text
        Dim NuovoProdottoNoleggioDescrizione As String = TextBox3.Text
        Dim NuovoProdottoNoleggio_Immagine As String = TextBoxImg.Text
        ' ComboBox2's text holds the selected point's ID and is converted to Integer; this method
        ' has no handler, so a non-numeric value raises an exception in the caller.
        Dim NuovoProdottoNoleggioIDPunto As Integer = ComboBox2.Text

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open() ' Apre la connessione al Database
        End If

        myQuery = "INSERT INTO NoleggioProdotti (Identificativo, Targa, Modello, NSerie, Colore, Descrizione, Immagine, IDPunto)"
        myQuery &= " VALUES (@Identificativo,@Targa,@Modello,@NSerie,@Colore,@Descrizione,@Immagine,@IDPunto)"
        Dim myCommand As MySql.Data.MySqlClient.MySqlCommand
        myCommand = New MySql.Data.MySqlClient.MySqlCommand(myQuery, objConnection)
        myCommand.Parameters.AddWithValue("@Identificativo", NuovoProdottoNoleggio)
        myCommand.Parameters.AddWithValue("@Targa", NuovoProdottoNoleggio_Targa)
        myCommand.Parameters.AddWithValue("@Modello", NuovoProdottoNoleggio_Modello)
        myCommand.Parameters.AddWithValue("@NSerie", NuovoProdottoNoleggio_NSerie)
        myCommand.Parameters.AddWithValue("@Colore", NuovoProdottoNoleggio_Colore)
        myCommand.Parameters.AddWithValue("@Descrizione", NuovoProdottoNoleggioDescrizione)
        myCommand.Parameters.AddWithValue("@Immagine", NuovoProdottoNoleggio_Immagine)
        myCommand.Parameters.AddWithValue("@IDPunto", NuovoProdottoNoleggioIDPunto)
        Dim MyData As MySql.Data.MySqlClient.MySqlDataAdapter = myCommand.ExecuteScalar

        ' The image step runs only when a path is set; the file written is the picture currently
        ' shown in PictureBoxImg, not a copy of the source file.
        If NuovoProdottoNoleggio_Immagine <> "" Then
            'Ritrovo ID
            myQuery = "SELECT MAX(ID) FROM NoleggioProdotti WHERE Identificativo=@Identificativo"
            Dim myCommand0 As MySql.Data.MySqlClient.MySqlCommand
            myCommand0 = New MySql.Data.MySqlClient.MySqlCommand(myQuery, objConnection)
            myCommand0.Parameters.AddWithValue("@Identificativo", NuovoProdottoNoleggio)
            Dim MyData1 As MySql.Data.MySqlClient.MySqlDataReader
            MyData1 = myCommand0.ExecuteReader
            MyData1.Read()
            Dim myInt As Integer = MyData1.Item(0)
            ' The image folder and file are named from the row ID followed by the identifier. For
            ' example, ID 42 and "BICI7" give Noleggio\42BICI7\42BICI7.bmp under PercorsoDati.
            ' Characters not allowed in file names, and the backslash, become underscores.
            Dim NomeDir = MyData1.Item(0).ToString & NuovoProdottoNoleggio
            For Each c As Char In New String(IO.Path.GetInvalidFileNameChars()) & "\"
                NomeDir = NomeDir.Replace(c, "_"c)
            Next
            MyData1.Close()
            If System.IO.Directory.Exists(Principale.PercorsoDati & "\Noleggio\" & NomeDir) = False Then
                System.IO.Directory.CreateDirectory(Principale.PercorsoDati & "\Noleggio\" & NomeDir) ' Se la directory dei dati non esiste viene creata
            End If
            PictureBoxImg.Image.Save(IO.Path.Combine(Principale.PercorsoDati, "Noleggio", NomeDir, NomeDir & ".bmp"))

            'Aggiorno Percorso Immagine
            myQuery = "UPDATE NoleggioProdotti SET Immagine=@Immagine WHERE ID=@ID"
            Dim myCommand2 As MySql.Data.MySqlClient.MySqlCommand
            myCommand2 = New MySql.Data.MySqlClient.MySqlCommand(myQuery, objConnection)
            myCommand2.Parameters.AddWithValue("@Immagine", IO.Path.Combine(Principale.PercorsoDati, "Noleggio", NomeDir, NomeDir & ".bmp"))
            myCommand2.Parameters.AddWithValue("@ID", myInt)
            Dim MyData2 As MySql.Data.MySqlClient.MySqlDataAdapter = myCommand2.ExecuteScalar

        End If

        ' The connection is closed and reopened between the product change and the log entry.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        'Inserisce Operazione
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim Utente = Principale.TextBox6.Text

        ' Each change adds a row to Operazioni with date, time, a text description and the user
        ' name shown on the main form.
        myQuery = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,@Testo,@Utente);"
        myCommand = New MySql.Data.MySqlClient.MySqlCommand(myQuery, objConnection)
        myCommand.Parameters.AddWithValue("@Data", Principale.DataMySql(Now.Date, "D"))
        ' The time is rebuilt from hour and minute only, so 9:05 becomes "9:5" before CDate, and
        ' the seconds are dropped.
        myCommand.Parameters.AddWithValue("@Ora", Principale.DataMySql(CDate(CStr(Now.Hour) & ":" & CStr(Now.Minute)), ""))
        myCommand.Parameters.AddWithValue("@Testo", "Caricato il Prodotto per il Noleggio " & NuovoProdottoNoleggio & " - " & NuovoProdottoNoleggioDescrizione & " - " & NuovoProdottoNoleggio_Modello & " " & NuovoProdottoNoleggio_Targa & " - " & NuovoProdottoNoleggio_NSerie & " - " & NuovoProdottoNoleggio_Colore)
        myCommand.Parameters.AddWithValue("@Utente", Utente)
        MyData = myCommand.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        MsgBox("Prodotto per il Noleggio " & NuovoProdottoNoleggio & " Caricato!", vbInformation)
    End Sub

    Function Duplicato() As Boolean
        ' Torna True se c'è già un prodotto per il noleggio con lo stesso ID nel database
        Dim myQuery As String
        Dim myCommand As MySql.Data.MySqlClient.MySqlCommand
        Dim MyData As MySql.Data.MySqlClient.MySqlDataReader
        Dim i As Integer

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open() ' Apre la connessione al Database
        End If

        ' The count uses TextBox2's text exactly as typed, with no trimming.
        myQuery = "SELECT count(*) FROM NoleggioProdotti WHERE Identificativo=@Identificativo"
        myCommand = New MySql.Data.MySqlClient.MySqlCommand(myQuery, objConnection)
        myCommand.Parameters.AddWithValue("@Identificativo", TextBox2.Text)
        MyData = myCommand.ExecuteReader
        MyData.Read()
        i = MyData.Item(0)
        MyData.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If i > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Elimina un Prodotto per il Noleggio dal Database
        ' se esiste conferma

        If TextBox4.Text = "" Then
            MsgBox("Impossibile Proseguire! Nessun Prodotto per il Noleggio Selezionato!", vbExclamation)
            Exit Sub
        End If

        If MsgBox("Eliminare il Prodotto per il Noleggio " & TextBox5.Text & " ID:" & TextBox4.Text & "?", vbYesNo) = vbYes Then
            EliminaProdotto()
            Reset()
        End If
    End Sub

    Private Sub EliminaProdotto()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open() ' Apre la connessione al Database
        End If
        ' The row is deleted by the ID held in TextBox4.
        Dim myQuery As String = "DELETE FROM NoleggioProdotti WHERE ID=@ID"
        Dim myCommand As MySql.Data.MySqlClient.MySqlCommand
        myCommand = New MySql.Data.MySqlClient.MySqlCommand(myQuery, objConnection)
        myCommand.Parameters.AddWithValue("@ID", TextBox4.Text)
        Dim MyData As MySql.Data.MySqlClient.MySqlDataAdapter = myCommand.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        'Inserisce Operazione
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim Utente = Principale.TextBox6.Text

        myQuery = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,@Testo,@Utente);"
        myCommand = New MySql.Data.MySqlClient.MySqlCommand(myQuery, objConnection)
        myCommand.Parameters.AddWithValue("@Data", Principale.DataMySql(Now.Date, "D"))
        myCommand.Parameters.AddWithValue("@Ora", Principale.DataMySql(CDate(CStr(Now.Hour) & ":" & CStr(Now.Minute)), ""))
        ' The log text takes the current contents of the edit boxes, so any edits made before
        ' deleting appear in the log.
        myCommand.Parameters.AddWithValue("@Testo", "Eliminato il Prodotto per il Noleggio ID:" & TextBox4.Text & " - " & TextBox5.Text & " - " & TextBox1.Text & " - " & TextBox8.Text & " - " & TextBox11.Text & " - " & TextBox12.Text)
        myCommand.Parameters.AddWithValue("@Utente", Utente)
        MyData = myCommand.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        MsgBox("Prodotto per il Noleggio Eliminato!", vbInformation)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Modifica un prodotto esistente comparandolo accanto e chiedendo conferma
        If TextBox4.Text = "" Then
            MsgBox("Impossibile Proseguire! Nessun Prodotto per il Noleggio Selezionato!", vbExclamation)
            Exit Sub
        End If

        If MsgBox("Modificare il Prodotto per il Noleggio " & TextBox5.Text & " ID:" & TextBox4.Text & " con i dati visualizzati?", vbYesNo) = vbYes Then
            ModificaProdotto()
            Reset()
        End If
    End Sub

    ''' <summary>
    ''' Every column of the row with ID TextBox4 is overwritten from the edit fields, including the
    ''' identifier taken from the editable TextBox2.
    ''' </summary>
    Private Sub ModificaProdotto()
        ' Modifica un articolo nel Database

        Dim myQuery As String
        Dim ProdottoNoleggio As String = TextBox2.Text
        Dim ProdottoNoleggio_Targa As String = TextBox1.Text
        Dim ProdottoNoleggio_Modello As String = TextBox8.Text
        Dim ProdottoNoleggio_NSerie As String = TextBox11.Text
        Dim ProdottoNoleggio_Colore As String = TextBox12.Text
        Dim ProdottoNoleggioDescrizione As String = TextBox3.Text
        Dim ProdottoNoleggio_Immagine As String = TextBoxImg.Text
        Dim ProdottoNoleggioIDPunto As Integer = ComboBox2.Text

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open() ' Apre la connessione al Database
        End If

        myQuery = "UPDATE NoleggioProdotti SET Identificativo=@Identificativo, Targa=@Targa, Modello=@Modello, NSerie=@NSerie, Colore=@Colore, Descrizione=@Descrizione, Immagine=@Immagine, IDPunto=@IDPunto WHERE ID=@ID"
        Dim myCommand As MySql.Data.MySqlClient.MySqlCommand
        myCommand = New MySql.Data.MySqlClient.MySqlCommand(myQuery, objConnection)
        myCommand.Parameters.AddWithValue("@Identificativo", ProdottoNoleggio)
        myCommand.Parameters.AddWithValue("@Targa", ProdottoNoleggio_Targa)
        myCommand.Parameters.AddWithValue("@Modello", ProdottoNoleggio_Modello)
        myCommand.Parameters.AddWithValue("@NSerie", ProdottoNoleggio_NSerie)
        myCommand.Parameters.AddWithValue("@Colore", ProdottoNoleggio_Colore)
        myCommand.Parameters.AddWithValue("@Descrizione", ProdottoNoleggioDescrizione)
        myCommand.Parameters.AddWithValue("@Immagine", ProdottoNoleggio_Immagine)
        myCommand.Parameters.AddWithValue("@IDPunto", ProdottoNoleggioIDPunto)
        myCommand.Parameters.AddWithValue("@ID", TextBox4.Text)
        Dim MyData As MySql.Data.MySqlClient.MySqlDataAdapter = myCommand.ExecuteScalar

        If ProdottoNoleggio_Immagine <> "" Then
            'Ritrovo ID
            Dim myInt As Integer = TextBox4.Text
            ' The folder name uses the new identifier, so renaming a product writes its image to a
            ' new folder named from the ID and the new name.
            Dim NomeDir = TextBox4.Text & ProdottoNoleggio
            For Each c As Char In New String(IO.Path.GetInvalidFileNameChars()) & "\"
                NomeDir = NomeDir.Replace(c, "_"c)
            Next
            If System.IO.Directory.Exists(Principale.PercorsoDati & "\Noleggio\" & NomeDir) = False Then
                System.IO.Directory.CreateDirectory(Principale.PercorsoDati & "\Noleggio\" & NomeDir) ' Se la directory dei dati non esiste viene creata
            End If
            PictureBoxImg.Image.Save(IO.Path.Combine(Principale.PercorsoDati, "Noleggio", NomeDir, NomeDir & ".bmp"))

            'Aggiorno Percorso Immagine
            myQuery = "UPDATE NoleggioProdotti SET Immagine=@Immagine WHERE ID=@ID"
            Dim myCommand2 As MySql.Data.MySqlClient.MySqlCommand
            myCommand2 = New MySql.Data.MySqlClient.MySqlCommand(myQuery, objConnection)
            ' This replaces the Immagine value written by the first update with the path of the
            ' stored copy.
            myCommand2.Parameters.AddWithValue("@Immagine", IO.Path.Combine(Principale.PercorsoDati, "Noleggio", NomeDir, NomeDir & ".bmp"))
            myCommand2.Parameters.AddWithValue("@ID", myInt)
            Dim MyData2 As MySql.Data.MySqlClient.MySqlDataAdapter = myCommand2.ExecuteScalar

        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        'Inserisce Operazione
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim Utente = Principale.TextBox6.Text

        myQuery = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,@Testo,@Utente);"
        myCommand = New MySql.Data.MySqlClient.MySqlCommand(myQuery, objConnection)
        myCommand.Parameters.AddWithValue("@Data", Principale.DataMySql(Now.Date, "D"))
        myCommand.Parameters.AddWithValue("@Ora", Principale.DataMySql(CDate(CStr(Now.Hour) & ":" & CStr(Now.Minute)), ""))
        ' The log records both the old ID and identifier from TextBox4 and TextBox5 and the new
        ' values that were saved.
        myCommand.Parameters.AddWithValue("@Testo", "Modificato il Prodotto per il Noleggio ID " & TextBox4.Text & " - " & TextBox5.Text & " in " & ProdottoNoleggio & " - " & ProdottoNoleggioDescrizione & " - " & ProdottoNoleggio_Modello & " " & ProdottoNoleggio_Targa & " - " & ProdottoNoleggio_NSerie & " - " & ProdottoNoleggio_Colore)
        myCommand.Parameters.AddWithValue("@Utente", Utente)
        MyData = myCommand.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        MsgBox("Prodotto per il Noleggio ID " & TextBox4.Text & " Modificato!", vbInformation)
    End Sub

End Class
