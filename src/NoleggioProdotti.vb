' Windows form for listing, adding, editing and deleting rental products in a database opened
' through Jet OLE DB, where each product belongs to a rental point. When the form is shown, it
' fills two paired combo boxes with rental point names and IDs, then fills the grid from a
' filtered product query. Clicking a grid row copies its values into the edit fields. Create, edit
' and delete read those fields, build SQL by concatenation with single quotes doubled, can save
' the shown picture as a bitmap under the data folder, and write an Operazioni log row. Reset then
' clears the fields and reloads both lists. Each database method opens the one shared connection
' if it is closed and closes it at the end of its normal path.
Option Explicit On

Imports System.Data.OleDb
Imports System.IO

Public Class NoleggioProdotti

    ''' <summary>
    ''' One connection is shared by every database method. The database path is read from
    ''' Principale.TextBox5 when this form instance is created, so a later change to that box does
    ''' not reach a form that already exists.
    ''' </summary>
    Private objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")

    'Controllo se è il primo avvio del Form
    Private Apertura As Integer = 1
    'Creo la cartella dei dati del Noleggio nel PC dell'utente
    Private Sub NoleggioProdotti_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' The Noleggio folder under the program's data path holds one image subfolder per product,
        ' which CreaProdotto and ModificaProdotto create.
        Dim dirname As String = Principale.PercorsoDati & "\Noleggio"

        If Not Directory.Exists(dirname) Then
            Directory.CreateDirectory(dirname)
        End If

    End Sub

    ''' <summary>
    ''' Shown runs after Load. The rental point combos are filled before the grid, and Apertura
    ''' drops to 0 once this first fill is done.
    ''' </summary>
    Private Sub NoleggioProdotti_Shown(sender As System.Object, e As System.EventArgs) Handles MyBase.Shown
        riempicomboPuntiNoleggio()
        CercaProdottiNoleggio()
        Apertura = 0
    End Sub

    ''' <summary>
    ''' Fills ComboBox1 with names and ComboBox2 with IDs, both from one query ordered by
    ''' Denominazione, so position i in one matches position i in the other.
    ''' ComboBox1_SelectedIndexChanged depends on this pairing. With no rental points, it warns and
    ''' leaves both combos empty.
    ''' </summary>
    Private Sub riempicomboPuntiNoleggio()
        ' Any runtime error jumps straight to flaplist. That jump skips the connection close
        ' further down.
        On Error GoTo flaplist
        ComboBox1.Items.Clear()
        ComboBox2.Items.Clear()

        'Riempiamo la combo con i Punti Noleggio.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        'Conto i Punti Noleggio presenti.
        Dim query As String = "SELECT count(*) FROM NoleggioPunti"
        Dim objCommand As New OleDbCommand(query, objConnection)
        Dim ObjReader As OleDbDataReader = objCommand.ExecuteReader
        ObjReader.Read()
        Dim righe As Integer = ObjReader.Item(0)
        ObjReader.Close()

        If righe > 0 Then

            'Riempo le combo
            query = "SELECT ID,Denominazione FROM NoleggioPunti ORDER BY Denominazione"
            Dim cmd1 As New OleDbCommand(query, objConnection)
            Dim dr1 As OleDbDataReader = cmd1.ExecuteReader
            Dim j As Integer
            ' Reads righe rows, the count taken above, adding the name at item 1 and the ID at
            ' item 0 to the same position in each combo.
            For j = 0 To righe - 1
                dr1.Read()
                'Popolo la combo dei Punti Noleggio.
                ComboBox1.Items.Add(dr1.Item(1))
                ComboBox2.Items.Add(dr1.Item(0))
            Next
            dr1.Close()
            ' Selecting index 0 in ComboBox1 raises its SelectedIndexChanged handler, which copies
            ' the first ID into ComboBox2's text, ready for CreaProdotto and ModificaProdotto to
            ' read.
            ComboBox2.SelectedIndex = 0
            ComboBox1.SelectedIndex = 0

        Else
            ' Both combos stay empty in this case, so nothing supplies a rental point ID for a new
            ' or edited product.
            MsgBox("Nessun Punto di Noleggio!" & vbCrLf & "Non potranno essere caricati i prodotti!", vbExclamation)
        End If

        'Chiudo la Connessione facendo Refresh dei Dati.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


' Reached both by falling through after a normal run and by the On Error jump. Err.Number is 0 on
' the normal path, so the report block is skipped.
flaplist:
        If Err.Number Then
            MsgBox("Unexpected error" + Str(Err.Number) & " in Form " & Me.Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            'Salva su file l'errore in caso di necessità
            Dim percorsoErroriPgm As String = Application.StartupPath & "\Error.log"
            ' Appends one line to Error.log in the startup folder with day/month/year,
            ' hour:minute, the error number, Erl, the form name and the description. AppendAllText
            ' creates the file if it does not exist.
            File.AppendAllText(percorsoErroriPgm, DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    'Riempio la DataGridView con i Prodotti per il Noleggio
    '----------------------------------------------------------------------------------------------------------------------------------
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        CercaProdottiNoleggio()
    End Sub

    ''' <summary>
    ''' Fills the grid with products whose Identificativo contains TextBox9's text and whose
    ''' Descrizione contains TextBox10's text. With both boxes empty, each pattern is '%%', which
    ''' matches every row where both columns are non-null.
    ''' </summary>
    Private Sub CercaProdottiNoleggio()
        On Error GoTo flaplist
        DataGridView1.Rows.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        'Carico i dati nella DataGridView
        Dim esistenza As Integer
        ' Counts the matching rows first so grid rows can be added and addressed by index j in the
        ' loop. Doubling single quotes keeps a typed quote inside the string literal.
        Dim query As String = "SELECT count(*) FROM NoleggioProdotti WHERE Identificativo LIKE '%" & TextBox9.Text.Replace("'", "''") & "%' AND Descrizione LIKE '%" & TextBox10.Text.Replace("'", "''") & "%'"
        Dim objCommand As New OleDbCommand(query, objConnection)
        Dim objReader As OleDbDataReader = objCommand.ExecuteReader
        objReader.Read()
        esistenza = objReader.Item(0)
        objReader.Close()
        If esistenza > 0 Then
            'Aggiungo i Prodotti alla griglia.
            query = "SELECT * FROM NoleggioProdotti WHERE Identificativo LIKE '%" & TextBox9.Text.Replace("'", "''") & "%' AND Descrizione LIKE '%" & TextBox10.Text.Replace("'", "''") & "%'"
            Dim cmd As New OleDbCommand(query, objConnection)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            Dim j As Integer
            ' Row j of the grid is the j-th product read, because the grid was cleared at the
            ' start.
            For j = 0 To esistenza - 1
                dr.Read()
                DataGridView1.Rows.Add(1)
                ' Grid columns 0 to 7 take table columns 0 to 7 of SELECT * in order. This is the
                ' same order CreaProdotto inserts: ID, Identificativo, Targa, Modello, NSerie,
                ' Colore, Descrizione, Immagine.
                DataGridView1.Item(0, j).Value = dr.Item(0)
                DataGridView1.Item(1, j).Value = dr.Item(1)
                DataGridView1.Item(2, j).Value = dr.Item(2)
                DataGridView1.Item(3, j).Value = dr.Item(3)
                DataGridView1.Item(4, j).Value = dr.Item(4)
                DataGridView1.Item(5, j).Value = dr.Item(5)
                DataGridView1.Item(6, j).Value = dr.Item(6)
                DataGridView1.Item(7, j).Value = dr.Item(7)

                'Cerco il Punto di Noleggio e riporto la denominazione.
                query = "SELECT * FROM NoleggioPunti WHERE ID=" & dr.Item(8)
                Dim cmdA As New OleDbCommand(query, objConnection)
                Dim drA As OleDbDataReader = cmdA.ExecuteReader
                If drA.Read() Then DataGridView1.Item(8, j).Value = drA.Item(1)
                drA.Close()

            Next
            dr.Close()

        End If


        'Chiudo la Connessione facendo Refresh dei Dati.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


' Same shared report block as in riempicomboPuntiNoleggio, except that the connection is closed
' first here.
flaplist:
        If Err.Number Then
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            MsgBox("Unexpected error" + Str(Err.Number) & " in Form " & Me.Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            'Salva su file l'errore in caso di necessità
            Dim percorsoErroriPgm As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(percorsoErroriPgm, DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub


    'Seleziono il Prodotto da Modificare
    '----------------------------------------------------------------------------------------------------------------------------------
    Private Sub DataGridView1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        ' CurrentRow is Nothing when the grid has no rows, so the ID lookup below would have no
        ' row to read.
        If DataGridView1.CurrentRow Is Nothing Then
            Exit Sub
        End If
        If MsgBox("Selezionare il Prodotto per il Noleggio ID:" & DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo) = vbYes Then
            SelezionaProdotto()
        End If
    End Sub

    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    ''' <summary>
    ''' Copies the current grid row into the edit fields. The identifier goes to both TextBox5 and
    ''' TextBox2: TextBox5 keeps the value as loaded for confirmation messages and log text, while
    ''' TextBox2 is the editable value that create and edit write to the database.
    ''' </summary>
    Private Sub SelezionaProdotto()
        'Riporto i dati del Prodotto nei campi di testo.
        TextBox4.Text = DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value
        TextBox5.Text = DataGridView1.Item(1, DataGridView1.CurrentRow.Index).Value
        TextBox2.Text = TextBox5.Text
        TextBox1.Text = DataGridView1.Item(2, DataGridView1.CurrentRow.Index).Value
        TextBox8.Text = DataGridView1.Item(3, DataGridView1.CurrentRow.Index).Value
        TextBox11.Text = DataGridView1.Item(4, DataGridView1.CurrentRow.Index).Value
        TextBox12.Text = DataGridView1.Item(5, DataGridView1.CurrentRow.Index).Value
        TextBox3.Text = DataGridView1.Item(6, DataGridView1.CurrentRow.Index).Value
        TextBoxImg.Text = DataGridView1.Item(7, DataGridView1.CurrentRow.Index).Value


        'Controllo se esiste l'immagine nel PC
        If System.IO.File.Exists(TextBoxImg.Text.ToString()) Then
            'Copio l'immagine per non bloccare il file, che potrà essere risalvato
            Using immagineFile As System.Drawing.Image = System.Drawing.Image.FromFile(TextBoxImg.Text.ToString())
                PictureBoxImg.Image = New System.Drawing.Bitmap(immagineFile)
            End Using
        Else
            'Se non esiste mostro l'immagine no foto che trovo in ArcImg
            PictureBoxImg.Image = My.Forms.ArcImg.PictureBoxNoFoto.Image
        End If

        'Seleziono il Punto di Noleggio.
        ComboBox1.SelectedItem = DataGridView1.Item(8, DataGridView1.CurrentRow.Index).Value

    End Sub

    ''' <summary>
    ''' Keeps ComboBox2's text equal to the ID at ComboBox1's index, using the pairing built in
    ''' riempicomboPuntiNoleggio. For example, index 2 in ComboBox1 with item 2 of ComboBox2 equal
    ''' to 7 sets ComboBox2.Text to "7", which later becomes IDPunto 7.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        'Seleziono il Punto di Noleggio.
        ComboBox2.Text = ""
        ComboBox2.SelectedText = ComboBox2.Items(ComboBox1.SelectedIndex)
    End Sub

    'Elimina Immagine
    '-------------------------------------------------------------------------------------------------------------------------------------------------
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        'elimina immagine.
        TextBoxImg.Text = ""
        ' With the path empty, CreaProdotto and ModificaProdotto skip the image save, and the
        ' product is stored with an empty Immagine.
        PictureBoxImg.Image = My.Forms.ArcImg.PictureBoxNoFoto.Image
    End Sub

    'Carica Immagine
    '--------------------------------------------------------------------------------------------------------------------------------
    Private Sub ButtonImg_Click(sender As Object, e As EventArgs) Handles ButtonImg.Click
        OpenFileDialog1.Filter = "File (*.*)|*.*"
        OpenFileDialog1.InitialDirectory = Application.StartupPath
        OpenFileDialog1.Multiselect = False
        ' If the dialog is cancelled, the current path and picture stay unchanged.
        If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If

        Try
            ' The path is set before loading. If Load fails, the path stays and the placeholder is
            ' shown, so a later save writes the placeholder picture to the product's bitmap file.
            TextBoxImg.Text = OpenFileDialog1.FileName

            PictureBoxImg.Load(TextBoxImg.Text)
        Catch ex As Exception
            'Mostro l'immagine di No Foto
            PictureBoxImg.Image = My.Forms.ArcImg.PictureBoxNoFoto.Image
        End Try

        OpenFileDialog1.Dispose()

    End Sub

    'Elimino tutti i campi dei dati
    Private Sub Reset()

        'Svuoto campi dei dati.
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox2.Text = ""
        TextBox1.Text = ""
        TextBox8.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
        TextBox3.Text = ""
        TextBoxImg.Text = ""
        PictureBoxImg.Image = My.Forms.ArcImg.PictureBoxNoFoto.Image

        ' Reloads both combos and the grid so they show the change just written.
        riempicomboPuntiNoleggio()
        CercaProdottiNoleggio()

    End Sub

    'Carica Nuovo Prodotto
    '----------------------------------------------------------------------------------------------------------------------------------------------------
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' TrimEnd removes only trailing spaces, so an identifier made only of spaces counts as
        ' empty.
        If TextBox2.Text.TrimEnd(" "c) = "" Then
            MsgBox("Impossibile Caricare il Prodotto per il Noleggio con Identificativo Nullo!!!", vbCritical)
            Exit Sub
        Else
            ' A duplicate identifier is only a warning. The user may still insert a second product
            ' with the same identifier.
            If Duplicato() = True Then
                If MsgBox("Esiste già un Prodotto per il Noleggio con questo Identificativo. Proseguire ugualmente?", vbYesNo) = vbNo Then
                    Exit Sub
                End If
            End If
            'Creo il Nuovo Prodotto
            CreaProdotto()
            ' Clearing and reloading happens only after CreaProdotto has finished without an
            ' exception.
            Reset()

        End If

    End Sub

    ''' <summary>
    ''' Order of steps: insert the row, find its new ID, save the picture into a folder named from
    ''' that ID, point Immagine at the saved copy, then write the log row.
    ''' </summary>
    Private Sub CreaProdotto()
        'Prima aggiungo il nuovo prodotto, poi salvo l'immagine se è stata scelta.
        Dim Identificativo As String = TextBox2.Text.Replace("'", "''")
        Dim Descrizione As String = TextBox3.Text.Replace("'", "''")
        Dim Targa As String = TextBox1.Text.Replace("'", "''")
        Dim Modello As String = TextBox8.Text.Replace("'", "''")
        Dim NSerie As String = TextBox11.Text.Replace("'", "''")
        Dim Colore As String = TextBox12.Text.Replace("'", "''")
        Dim Immagine As String = TextBoxImg.Text.Replace("'", "''")
        ' ComboBox2's text holds the rental point ID placed there by
        ' ComboBox1_SelectedIndexChanged, and it is converted to Integer here.
        Dim IDPunto As Integer = ComboBox2.Text
        Dim cmd As OleDbCommand
        Dim r As OleDbDataAdapter
        Dim sql As String

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        sql = "INSERT INTO NoleggioProdotti (Identificativo, Targa, Modello, NSerie, Colore, Descrizione, Immagine, IDPunto)"
        ' Immagine first receives the chosen source path. When a picture is present, it is
        ' replaced below by the path of the saved copy.
        sql = sql & " VALUES ('" & Identificativo & "','" & Targa & "','" & Modello & "','" & NSerie & "','" & Colore & "','" & Descrizione & "','" & Immagine & "'," & IDPunto & ")"

        cmd = New OleDbCommand(sql, objConnection)
        r = cmd.ExecuteScalar

        'controllo se il prodotto ha immagine, se non la possiede non inserisco niente nella tabella
        If (Immagine <> "") Then


            'Mi salvo la foto
            sql = "SELECT MAX(ID) FROM NoleggioProdotti WHERE Identificativo='" & Identificativo & "'"
            Dim cmdR As New OleDbCommand(sql, objConnection)
            Dim readerR As OleDbDataReader = cmdR.ExecuteReader()
            readerR.Read()
            Dim id As Integer = readerR.Item(0)
            ' Folder and file names join the new ID and the quote-doubled identifier. For example,
            ' ID 42 with identifier AB123 gives Noleggio\42AB123\42AB123.bmp. Characters not
            ' allowed in file names, and the backslash, become underscores.
            Dim manipola As String = readerR.Item(0).ToString & Identificativo
            For Each c As Char In New String(Path.GetInvalidFileNameChars()) & "\"
                manipola = manipola.Replace(c, "_"c)
            Next
            readerR.Close()

            ' The per-product folder sits under Noleggio and is created when missing.
            If Not Directory.Exists(Principale.PercorsoDati & "\Noleggio\" & manipola) Then
                Directory.CreateDirectory(Principale.PercorsoDati & "\Noleggio\" & manipola)
            End If

            ' Saves the picture currently shown, not the source file, and replaces any earlier
            ' file at that path.
            PictureBoxImg.Image.Save(IO.Path.Combine(Principale.PercorsoDati, "Noleggio", manipola, manipola & ".bmp"))

            ' The stored path is quote-doubled because the data folder itself may contain a quote.
            sql = "UPDATE NoleggioProdotti SET Immagine='" & IO.Path.Combine(Principale.PercorsoDati, "Noleggio", manipola, manipola & ".bmp").Replace("'", "''") & "' WHERE ID=" & id
            Dim cmdx As New OleDbCommand(sql, objConnection)
            Dim Rx As OleDbDataAdapter = cmdx.ExecuteScalar

        End If

        'Scrivo l'inserimento nel registro di Base.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim testoUtente As String
        testoUtente = Principale.TextBox6.Text
        testoUtente = testoUtente.Replace("'", "''")
        ' The log row holds the date, the time as hour:minute, a description built from the new
        ' product's fields and the user name from Principale.TextBox6. Minutes are not
        ' zero-padded, so 9:05 is stored as 9:5.
        sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Caricato il Prodotto per il Noleggio " & Identificativo & " - " & Descrizione & " - " & Modello & " " & Targa & " - " & NSerie & " - " & Colore & "','" & testoUtente & "');"
        Dim cmdz As OleDbCommand
        Dim rz As OleDbDataAdapter
        cmdz = New OleDbCommand(sql, objConnection)
        rz = cmdz.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


        MsgBox("Prodotto per il Noleggio " & Identificativo & " Caricato!", vbInformation)

    End Sub


    'Funzione booleana di controllo dei prodotti che hanno identificativo già presente nel database
    '----------------------------------------------------------------------------------------------------------------------------------------------------
    Function Duplicato() As Boolean

        ' Counts rows whose Identificativo exactly equals TextBox2's text. It returns True for one
        ' or more matches and False for none.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim esistenza As Integer
        Dim cmdd As OleDbCommand
        Dim ReadScalar As OleDbDataReader
        Dim Sql = "SELECT count(*) FROM NoleggioProdotti WHERE Identificativo='" & TextBox2.Text.Replace("'", "''") & "'"
        cmdd = New OleDbCommand(Sql, objConnection)
        ReadScalar = cmdd.ExecuteReader
        ReadScalar.Read()
        esistenza = ReadScalar.Item(0)
        ReadScalar.Close()
        'Chiudo la Connessione facendo Refresh dei Dati.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If esistenza > 0 Then
            Return True
        End If

        Return False

    End Function

    'Elimina Prodotto Selezionato
    '----------------------------------------------------------------------------------------------------------------------------------------------------
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' TextBox4 holds the selected product's ID. It is empty until a row is selected and again
        ' after Reset.
        If TextBox4.Text = "" Then
            MsgBox("Impossibile Proseguire! Nessun Prodotto per il Noleggio Selezionato!", vbExclamation)
        Else
            If MsgBox("Eliminare il Prodotto per il Noleggio " & TextBox5.Text & " ID:" & TextBox4.Text & "?", vbYesNo) = vbYes Then
                ' EliminaProdotto runs before Reset because its log text reads the product fields
                ' that Reset clears.
                EliminaProdotto()
                Reset()
            End If
        End If
    End Sub

    Private Sub EliminaProdotto()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim cmd As OleDbCommand
        Dim r As OleDbDataAdapter
        ' The ID is put into the SQL unquoted, as a number.
        Dim sql = "DELETE FROM NoleggioProdotti WHERE ID=" & TextBox4.Text
        cmd = New OleDbCommand(sql, objConnection)
        r = cmd.ExecuteScalar

        'Scrivo l'eliminazione nel registro di Base.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim testoUtente As String
        testoUtente = Principale.TextBox6.Text
        testoUtente = testoUtente.Replace("'", "''")
        ' The log text is built from the values currently in the text boxes, which may have been
        ' edited since selection, rather than from the deleted row.
        sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Eliminato il Prodotto per il Noleggio ID:" & TextBox4.Text & " - " & TextBox5.Text.Replace("'", "''") & " - " & TextBox1.Text.Replace("'", "''") & " - " & TextBox8.Text.Replace("'", "''") & " - " & TextBox11.Text.Replace("'", "''") & " - " & TextBox12.Text.Replace("'", "''") & "','" & testoUtente & "');"
        Dim cmdz As OleDbCommand
        Dim rz As OleDbDataAdapter
        cmdz = New OleDbCommand(sql, objConnection)
        rz = cmdz.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        MsgBox("Prodotto per il Noleggio Eliminato!", 64)
    End Sub

    'MODIFICA PRODOTTO
    '----------------------------------------------------------------------------------------------------------------------------------------------------
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If TextBox4.Text = "" Then
            MsgBox("Impossibile Proseguire! Nessun Prodotto per il Noleggio Selezionato!", vbExclamation)
        Else
            If MsgBox("Modificare il Prodotto per il Noleggio " & TextBox5.Text & " ID:" & TextBox4.Text & " con i dati visualizzati?", vbYesNo) = vbYes Then
                ' ModificaProdotto runs before Reset because it reads the ID and field values that
                ' Reset clears.
                ModificaProdotto()
                Reset()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Updates every column of the row with ID from TextBox4, using the values now in the fields.
    ''' It then saves the picture, if a path is present, and logs the change.
    ''' </summary>
    Private Sub ModificaProdotto()
        'Prima modifico i dati del prodotto, poi salvo l'immagine se presente.

        Dim Identificativo As String = TextBox2.Text.Replace("'", "''")
        Dim Descrizione As String = TextBox3.Text.Replace("'", "''")
        Dim Targa As String = TextBox1.Text.Replace("'", "''")
        Dim Modello As String = TextBox8.Text.Replace("'", "''")
        Dim NSerie As String = TextBox11.Text.Replace("'", "''")
        Dim Colore As String = TextBox12.Text.Replace("'", "''")
        Dim Immagine As String = TextBoxImg.Text.Replace("'", "''")
        Dim IDPunto As Integer = ComboBox2.Text
        Dim cmd As OleDbCommand
        Dim r As OleDbDataAdapter
        Dim sql As String


        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' Immagine is first written as shown in TextBoxImg. When that is not empty, it is replaced
        ' below by the saved copy's path.
        sql = "UPDATE NoleggioProdotti SET Identificativo='" & Identificativo & "', Targa='" & Targa & "', Modello='" & Modello & "', NSerie='" & NSerie & "', Colore='" & Colore & "', Descrizione='" & Descrizione & "', Immagine='" & Immagine & "', IDPunto=" & IDPunto & " WHERE ID=" & TextBox4.Text

        cmd = New OleDbCommand(sql, objConnection)
        r = cmd.ExecuteScalar

        'Inserisco l'immagine solo se allegata
        If (Immagine <> "") Then
            Dim id As Integer = CInt(TextBox4.Text)
            ' The folder name joins the existing ID with the current identifier, using the same
            ' rule as CreaProdotto. Changing the identifier therefore saves the picture into a
            ' different folder.
            Dim manipola As String = TextBox4.Text & Identificativo
            For Each c As Char In New String(Path.GetInvalidFileNameChars()) & "\"
                manipola = manipola.Replace(c, "_"c)
            Next


            If Not Directory.Exists(Principale.PercorsoDati & "\Noleggio\" & manipola) Then
                Directory.CreateDirectory(Principale.PercorsoDati & "\Noleggio\" & manipola)
            End If

            ' For an unchanged product, the target is the file the picture was loaded from: ID 42
            ' with AB123 saves over Noleggio\42AB123\42AB123.bmp. This works because
            ' SelezionaProdotto kept a copy rather than the open file.
            PictureBoxImg.Image.Save(IO.Path.Combine(Principale.PercorsoDati, "Noleggio", manipola, manipola & ".bmp"))

            sql = "UPDATE NoleggioProdotti SET Immagine='" & IO.Path.Combine(Principale.PercorsoDati, "Noleggio", manipola, manipola & ".bmp").Replace("'", "''") & "' WHERE ID=" & id
            Dim cmdx As New OleDbCommand(sql, objConnection)
            Dim Rx As OleDbDataAdapter = cmdx.ExecuteScalar

        End If


        'Chiudo la Connessione facendo Refresh dei Dati.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


        'Scrivo la Modifica nel registro di Base.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim testoUtente As String
        testoUtente = Principale.TextBox6.Text
        testoUtente = testoUtente.Replace("'", "''")
        ' The log records the change from the identifier as loaded (TextBox5) to the new
        ' identifier and field values.
        sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Modificato il Prodotto per il Noleggio ID " & TextBox4.Text & " - " & TextBox5.Text.Replace("'", "''") & " in " & Identificativo & " - " & Descrizione & " - " & Modello & " " & Targa & " - " & NSerie & " - " & Colore & "','" & testoUtente & "');"
        Dim cmdz As OleDbCommand
        Dim rz As OleDbDataAdapter
        cmdz = New OleDbCommand(sql, objConnection)
        rz = cmdz.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' The ID in the message still comes from TextBox4, because Reset runs only after this
        ' method returns.
        MsgBox("Prodotto per il Noleggio ID " & TextBox4.Text & " Modificato!", 64)

    End Sub

End Class
