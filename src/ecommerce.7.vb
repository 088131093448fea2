' Manages the shop side of a Windows Forms tool: it fills the category and manufacturer pick lists
' from an online MySQL category table, adds new categories and manufacturers, creates missing
' manufacturers from supplier names in a local OleDb table, and uploads product pictures by FTP.
' Each MySQL method builds its own connection string from the host, name, user and password text
' boxes and closes its connection before returning. Table names are the prefix in
' TextBoxIkaShopTab joined to a fixed suffix. Name and ID combo boxes are filled in step and kept
' aligned by SelectedIndexChanged handlers, so picking a name selects the matching ID. New
' category rows take their parent ID from a root row ('Categorie' or 'Brands') and a namekey from
' nameKey.
Imports MySql.Data.MySqlClient
Imports System.Deployment.Internal.CodeSigning
Imports System.Diagnostics
Imports System.Data.Odbc
Imports System.Web

Partial Public Class ecommerce
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Local path of the picture file; ModificaImmagine passes it as the source to both FTP
    ''' uploads.
    ''' </summary>
    Friend WithEvents TextBoxPercorsoImmagine As System.Windows.Forms.TextBox
    ''' <summary>
    ''' File name the picture gets on the server, used as the last part of both FTP URLs.
    ''' </summary>
    Friend WithEvents TextBoxNomeImmagine As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Uploads the picture to the upload folder and then to its thumbnails folder. It then opens
    ''' its own MySQL connection and counts the file rows linked to the product selected in
    ''' DataGridViewOnline. A failed upload throws from WebClient before any database work starts.
    ''' </summary>
    Private Sub ModificaImmagine()
        FTPLoad(TextBoxPercorsoImmagine.Text, TextBoxNomeImmagine.Text)
        FTPLoadThumbnails(TextBoxPercorsoImmagine.Text, TextBoxNomeImmagine.Text)

        Dim DBConn As String
        Dim MyConnection As MySqlConnection


        Dim NumImmagini As Integer
        Dim readerImgOnline As MySqlDataReader
        Dim cmdConteggioImgOnline As MySqlCommand
        Dim SQLConteggioOnline

        ' Connect Timeout=5 makes Open give up after five seconds when the host does not answer.
        DBConn = "Data Source=" & TextBoxDBHost.Text _
        & ";Database=" & TextBoxDBName.Text _
        & ";User=" & TextBoxDBUser.Text _
        & ";Password=" & TextBoxDBPass.Text _
        & ";Connect Timeout=5;"

        MyConnection = New MySqlConnection(DBConn)
        If MyConnection.State = ConnectionState.Closed Then
            MyConnection.Open()
        End If

        ' The prefix is joined straight to the suffix: prefix "abc_" gives abc_hikashop_file. Only
        ' the product ID goes in as a parameter.
        SQLConteggioOnline = "SELECT Count(*) FROM " & TextBoxIkaShopTab.Text & "hikashop_file WHERE file_ref_id=@RefId"

        cmdConteggioImgOnline = New MySqlCommand(SQLConteggioOnline, MyConnection)
        ' The product ID is the first cell of the grid's current row, so a current row must exist
        ' when this runs.
        cmdConteggioImgOnline.Parameters.AddWithValue("@RefId", DataGridViewOnline.Item(0, DataGridViewOnline.CurrentRow.Index).Value)
        ' Count(*) always returns exactly one row, so a single Read is enough before reading
        ' column 0.
        readerImgOnline = cmdConteggioImgOnline.ExecuteReader
        readerImgOnline.Read()
        NumImmagini = readerImgOnline(0)
        readerImgOnline.Close()

        If NumImmagini > 0 Then

        End If
        ' Closing here releases the connection that was opened at the start of this method.
        If MyConnection.State = ConnectionState.Open Then
            MyConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Marking every key press as handled stops typing into the box. Its text can then only come
    ''' from picking an item, which keeps it aligned with the ID list.
    ''' </summary>
    Private Sub ComboBoxNomeImmagine_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBoxNomeImmagine.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The ID and URL lists are filled in the same order, so the same index names the same picture.
    ''' Setting the index here fires the URL handler below, which loads the picture.
    ''' </summary>
    Private Sub ComboBoxIDImmagine_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxIDImmagine.SelectedIndexChanged
        ComboBoxUrlImmagine.SelectedIndex = ComboBoxIDImmagine.SelectedIndex
    End Sub

    ''' <summary>
    ''' PictureBox.Load fetches the image from the URL text synchronously, so the form waits until
    ''' the image arrives or the load throws.
    ''' </summary>
    Private Sub ComboBoxUrlImmagine_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxUrlImmagine.SelectedIndexChanged
        PictureBox1.Load(ComboBoxUrlImmagine.Text)
    End Sub

    ''' <summary>
    ''' First link of the chain from name to ID to URL to displayed picture.
    ''' </summary>
    Private Sub ComboBoxNomeImmagine_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxNomeImmagine.SelectedIndexChanged
        ComboBoxIDImmagine.SelectedIndex = ComboBoxNomeImmagine.SelectedIndex
    End Sub

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        If ComboBoxUrlImmagine.Text <> "" Then
            ' Process.Start hands the URL to the system's default program for it, typically the
            ' web browser.
            System.Diagnostics.Process.Start(ComboBoxUrlImmagine.Text)
        End If
    End Sub

    ''' <summary>
    ''' Refills three category name combos and their three ID combos from the online product
    ''' categories. A count query first sets the progress bar maximum and the loop bound. The full
    ''' query is then read row by row, with column 0 going to each ID combo and column 3 to each
    ''' name combo, so every entry lands at the same index in both.
    ''' </summary>
    Private Sub RiempiCategorieOnline()
        Dim NumRecord As Integer, i As Integer
        ProgressBar4.Value = 0
        ComboBoxCategoriaNome1.Items.Clear()
        ComboBoxCategoriaNome2.Items.Clear()
        ComboBoxCategoriaID1.Items.Clear()
        ComboBoxCategoriaID2.Items.Clear()
        ComboBoxCatFiltroNome.Items.Clear()
        ComboBoxCatFiltroID.Items.Clear()
        Dim DBConn As String
        Dim MyConnection As MySqlConnection
        Dim SQLStringa
        Dim TotaleOnline As Integer
        Dim readerConteggioOnline As MySqlDataReader
        Dim cmdConteggioOnline As MySqlCommand
        Dim readersOnline As MySqlDataReader
        Dim cmdTotaleOnline As MySqlCommand

        DBConn = "Data Source=" & TextBoxDBHost.Text _
            & ";Database=" & TextBoxDBName.Text _
            & ";User=" & TextBoxDBUser.Text _
            & ";Password=" & TextBoxDBPass.Text _
            & ";Connect Timeout=5;"
        MyConnection = New MySqlConnection(DBConn)

        If MyConnection.State = ConnectionState.Closed Then
            MyConnection.Open()
        End If

        SQLStringa = "SELECT count(*) FROM " & TextBoxIkaShopTab.Text & "hikashop_category WHERE category_type='product'"
        cmdConteggioOnline = New MySqlCommand(SQLStringa, MyConnection)
        readerConteggioOnline = cmdConteggioOnline.ExecuteReader
        readerConteggioOnline.Read()
        TotaleOnline = readerConteggioOnline(0)
        readerConteggioOnline.Close()
        ' With zero categories, all six combos stay empty and no selection is set.
        If TotaleOnline > 0 Then
            ProgressBar4.Maximum = TotaleOnline
            SQLStringa = "SELECT * FROM " & TextBoxIkaShopTab.Text & "hikashop_category WHERE category_type='product'"
            cmdTotaleOnline = New MySqlCommand(SQLStringa, MyConnection)

            readersOnline = cmdTotaleOnline.ExecuteReader()
            For i = 0 To TotaleOnline - 1
                readersOnline.Read()
                ProgressBar4.Value += 1
                ' The row named 'Categorie' is listed as 'Nessuna', but its ID is still added, so
                ' picking 'Nessuna' selects that row's ID.
                If readersOnline(3) = "Categorie" Then
                    ComboBoxCategoriaNome1.Items.Add("Nessuna")
                    ComboBoxCategoriaNome2.Items.Add("Nessuna")
                    ComboBoxCatFiltroNome.Items.Add("Nessuna")
                Else
                    ComboBoxCategoriaNome1.Items.Add(readersOnline(3))
                    ComboBoxCategoriaNome2.Items.Add(readersOnline(3))
                    ComboBoxCatFiltroNome.Items.Add(readersOnline(3))
                End If
                ComboBoxCategoriaID1.Items.Add(readersOnline(0))
                ComboBoxCategoriaID2.Items.Add(readersOnline(0))
                ComboBoxCatFiltroID.Items.Add(readersOnline(0))
            Next
            readersOnline.Close()
            ' Setting index 0 fires the SelectedIndexChanged handlers, which select the matching
            ' IDs. ComboBoxCategoriaNome2 is filled but gets no selection.
            ComboBoxCategoriaNome1.SelectedIndex = 0
            ComboBoxCatFiltroNome.SelectedIndex = 0
        End If
        If MyConnection.State = ConnectionState.Open Then
            MyConnection.Close()
        End If
    End Sub


    ''' <summary>
    ''' Follows the same pattern as RiempiCategorieOnline for manufacturer rows. It fills only the
    ''' filter name and ID combos and lists the 'Brands' row as 'Nessuna'.
    ''' </summary>
    Private Sub RiempiFornitoriOnline()
        Dim NumRecord As Integer, i As Integer
        ProgressBar4.Value = 0
        ComboBoxForFiltroNome.Items.Clear()
        ComboBoxForFiltroID.Items.Clear()

        Dim DBConn As String
        Dim MyConnection As MySqlConnection
        Dim SQLStringa
        Dim TotaleOnline As Integer
        Dim readerConteggioOnline As MySqlDataReader
        Dim cmdConteggioOnline As MySqlCommand
        Dim readersOnline As MySqlDataReader
        Dim cmdTotaleOnline As MySqlCommand

        DBConn = "Data Source=" & TextBoxDBHost.Text _
            & ";Database=" & TextBoxDBName.Text _
            & ";User=" & TextBoxDBUser.Text _
            & ";Password=" & TextBoxDBPass.Text _
            & ";Connect Timeout=5;"
        MyConnection = New MySqlConnection(DBConn)

        If MyConnection.State = ConnectionState.Closed Then
            MyConnection.Open()
        End If

        SQLStringa = "SELECT count(*) FROM " & TextBoxIkaShopTab.Text & "hikashop_category WHERE category_type='manufacturer'"
        cmdConteggioOnline = New MySqlCommand(SQLStringa, MyConnection)
        readerConteggioOnline = cmdConteggioOnline.ExecuteReader
        readerConteggioOnline.Read()
        TotaleOnline = readerConteggioOnline(0)
        readerConteggioOnline.Close()
        If TotaleOnline > 0 Then
            ProgressBar4.Maximum = TotaleOnline
            SQLStringa = "SELECT * FROM " & TextBoxIkaShopTab.Text & "hikashop_category WHERE category_type='manufacturer'"
            cmdTotaleOnline = New MySqlCommand(SQLStringa, MyConnection)

            readersOnline = cmdTotaleOnline.ExecuteReader()
            For i = 0 To TotaleOnline - 1
                readersOnline.Read()
                ProgressBar4.Value += 1
                If readersOnline(3) = "Brands" Then
                    ComboBoxForFiltroNome.Items.Add("Nessuna")
                Else
                    ComboBoxForFiltroNome.Items.Add(readersOnline(3))
                End If
                ComboBoxForFiltroID.Items.Add(readersOnline(0))
            Next
            readersOnline.Close()
            ComboBoxForFiltroNome.SelectedIndex = 0
        End If
        If MyConnection.State = ConnectionState.Open Then
            MyConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Blocks typing so the category can only be picked from the list.
    ''' </summary>
    Private Sub ComboBoxCategoriaNome1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBoxCategoriaNome1.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Keeps the hidden ID combo on the same index as the name chosen.
    ''' </summary>
    Private Sub ComboBoxCategoriaNome1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxCategoriaNome1.SelectedIndexChanged
        ComboBoxCategoriaID1.SelectedIndex = ComboBoxCategoriaNome1.SelectedIndex
    End Sub

    Private Sub ComboBoxCategoriaNome2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBoxCategoriaNome2.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Keeps the second name and ID pair aligned in the same way as the first.
    ''' </summary>
    Private Sub ComboBoxCategoriaNome2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxCategoriaNome2.SelectedIndexChanged
        ComboBoxCategoriaID2.SelectedIndex = ComboBoxCategoriaNome2.SelectedIndex
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        aggCategoria()
    End Sub

    ''' <summary>
    ''' Adds the category typed in TextBox7, with TextBox8 as its description, after two guards. A
    ''' red PictureBoxCollegamento means there is no live connection. A name already in the category
    ''' list, or the literal 'Categorie', is refused; 'Categorie' must be checked separately because
    ''' the list shows that row as 'Nessuna'.
    ''' </summary>
    Private Sub aggCategoria()
        If PictureBoxCollegamento.BackColor = Color.Red Then
            MsgBox("La Connessione non è attiva!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        For i = 0 To ComboBoxCategoriaNome1.Items.Count - 1
            If TextBox7.Text = ComboBoxCategoriaNome1.Items.Item(i).ToString Or TextBox7.Text = "Categorie" Then
                MsgBox("La Categoria è già presente!", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
        Next

        Dim DBConn As String
        Dim MyConnection As MySqlConnection

        DBConn = "Data Source=" & TextBoxDBHost.Text _
            & ";Database=" & TextBoxDBName.Text _
            & ";User=" & TextBoxDBUser.Text _
            & ";Password=" & TextBoxDBPass.Text _
            & ";Connect Timeout=5;"
        MyConnection = New MySqlConnection(DBConn)

        If MyConnection.State = ConnectionState.Closed Then
            ' AggiungiCategoria and SistemaTABCategoryLeftRight run on this open connection, which
            ' is closed afterwards. RiempiCategorieOnline then reloads the lists over a connection
            ' of its own, so the new name appears.
            MyConnection.Open()
        End If
        AggiungiCategoria(TextBox7.Text, TextBox8.Text, MyConnection)
        SistemaTABCategoryLeftRight()
        If MyConnection.State = ConnectionState.Open Then
            MyConnection.Close()
        End If
        MsgBox("Categoria Aggiunta.", MsgBoxStyle.Information)
        TextBox7.Text = ""
        TextBox8.Text = ""
        RiempiCategorieOnline()
    End Sub

    ''' <summary>
    ''' Inserts one product category under the 'Categorie' root row, which must exist. It uses the
    ''' caller's connection, opens it if closed, and leaves closing to the caller. The new row is
    ''' published (1), has depth 2, uses the name as page title and alias, and gets a namekey of
    ''' 'product_' plus nameKey().
    ''' </summary>
    Private Sub AggiungiCategoria(ByVal NuovaCategoria, ByVal Descrizione, ByVal objConnection2)
        If objConnection2.State = ConnectionState.Closed Then
            objConnection2.Open()
        End If
        Dim SQLInsert As String
        Dim cmdInsert As MySqlCommand
        Dim readerInsert As MySqlDataAdapter

        Dim SQLStringa
        Dim categoryParent As Integer
        Dim cmdCategoryParent As MySqlCommand
        Dim readerCategoryParent As MySqlDataReader


        SQLStringa = "SELECT * FROM " & TextBoxIkaShopTab.Text & "hikashop_category WHERE category_type='product' AND category_name='Categorie'"

        cmdCategoryParent = New MySqlCommand(SQLStringa, objConnection2)
        readerCategoryParent = cmdCategoryParent.ExecuteReader
        readerCategoryParent.Read()
        ' The parent ID is column 0 of the root row. The reader is closed before the insert
        ' because a MySQL connection serves only one open reader at a time.
        categoryParent = readerCategoryParent(0)
        readerCategoryParent.Close()

        SQLInsert = "INSERT INTO " & TextBoxIkaShopTab.Text & "hikashop_category "
        SQLInsert = SQLInsert & "(category_parent_id,category_type,category_name,category_description,"
        SQLInsert = SQLInsert & "category_published,category_depth,category_page_title,category_alias,category_access,category_namekey)"
        SQLInsert = SQLInsert & " VALUES "
        ' categoryParent is an Integer read from the database, so it is concatenated directly.
        ' User text goes in through parameters, and @Nome is bound once but fills three columns.
        SQLInsert = SQLInsert & "(" & categoryParent & ",'product',@Nome,@Descrizione,"
        SQLInsert = SQLInsert & "1,2,@Nome,@Nome,'all',@NameKey)"

        cmdInsert = New MySqlCommand(SQLInsert, objConnection2)
        cmdInsert.Parameters.AddWithValue("@Nome", NuovaCategoria)
        cmdInsert.Parameters.AddWithValue("@Descrizione", Descrizione)
        cmdInsert.Parameters.AddWithValue("@NameKey", "product_" & nameKey())
        readerInsert = cmdInsert.ExecuteScalar
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        NUOVORIEMPI()
    End Sub

    ''' <summary>
    ''' Works like AggiungiCategoria, but for a manufacturer under the 'Brands' root row. The name
    ''' also fills the description column, and the namekey starts with 'manufacturer_'.
    ''' </summary>
    Private Sub AggiungiProduttore(ByVal NuovoProduttore, ByVal Descrizione, ByVal objConnection2)
        If objConnection2.State = ConnectionState.Closed Then
            objConnection2.Open()
        End If
        Dim SQLInsert As String
        Dim cmdInsert As MySqlCommand
        Dim readerInsert As MySqlDataAdapter

        Dim SQLStringa
        Dim categoryParent As Integer
        Dim cmdCategoryParent As MySqlCommand
        Dim readerCategoryParent As MySqlDataReader


        SQLStringa = "SELECT * FROM " & TextBoxIkaShopTab.Text & "hikashop_category WHERE category_type='manufacturer' AND category_name='Brands'"
        cmdCategoryParent = New MySqlCommand(SQLStringa, objConnection2)
        readerCategoryParent = cmdCategoryParent.ExecuteReader
        readerCategoryParent.Read()
        categoryParent = readerCategoryParent(0)
        readerCategoryParent.Close()

        SQLInsert = "INSERT INTO " & TextBoxIkaShopTab.Text & "hikashop_category "
        SQLInsert = SQLInsert & "(category_parent_id,category_type,category_name,category_description,"
        SQLInsert = SQLInsert & "category_published,category_depth,category_page_title,category_alias,category_access,category_namekey)"
        SQLInsert = SQLInsert & " VALUES "
        SQLInsert = SQLInsert & "(" & categoryParent & ",'manufacturer',@Nome,@Nome,"
        SQLInsert = SQLInsert & "1,2,@Nome,@Nome,'all',@NameKey)"

        cmdInsert = New MySqlCommand(SQLInsert, objConnection2)
        cmdInsert.Parameters.AddWithValue("@Nome", NuovoProduttore)
        cmdInsert.Parameters.AddWithValue("@NameKey", "manufacturer_" & nameKey())
        readerInsert = cmdInsert.ExecuteScalar
    End Sub

    ''' <summary>
    ''' Makes sure every distinct FornitoreNome in the local Merce table exists online as a
    ''' manufacturer. It reads the names over the shared objConnection, which it opens if needed and
    ''' leaves open, then finds the 'Brands' parent ID. For each name it counts rows with that name
    ''' under that parent and calls AggiungiProduttore when the count is 0, so a second run adds
    ''' nothing for names already present.
    ''' </summary>
    Private Sub CreaProduttoriOnlineDaMerce()
        Dim MyConnection As MySqlConnection
        Dim DBConn As String
        Dim cmdContaMerce As OleDb.OleDbCommand
        Dim SQLStringa
        Dim totaleMerce As Integer
        Dim readerContaMerce As OleDb.OleDbDataReader
        Dim readerMerce As OleDb.OleDbDataReader
        Dim cmdMerce As OleDb.OleDbCommand
        Dim SQLStringaMerce
        Dim categoryParent As Integer
        Dim cmdCategoryParent As MySqlCommand
        Dim readerCategoryParent As MySqlDataReader
        Dim MarchioPresente As Integer

        DBConn = "Data Source=" & TextBoxDBHost.Text _
      & ";Database=" & TextBoxDBName.Text _
      & ";User=" & TextBoxDBUser.Text _
      & ";Password=" & TextBoxDBPass.Text _
     & ";Connect Timeout=5;"
        MyConnection = New MySqlConnection(DBConn)

        ProgressBar4.Value = 0

        SQLStringa = ""
        MarchioPresente = 0

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        If MyConnection.State = ConnectionState.Closed Then
            MyConnection.Open()
        End If


        ' The inner distinct query lets Count(*) return the number of distinct names, which sets
        ' the progress maximum and the loop bound.
        SQLStringa = "SELECT Count(*) FROM (SELECT distinct(FornitoreNome) FROM Merce)"
        cmdContaMerce = New OleDb.OleDbCommand(SQLStringa, objConnection)
        readerContaMerce = cmdContaMerce.ExecuteReader()
        readerContaMerce.Read()
        totaleMerce = readerContaMerce(0)
        readerContaMerce.Close()


        If totaleMerce > 0 Then
            ProgressBar4.Maximum = totaleMerce

            SQLStringa = "SELECT * FROM (SELECT distinct(FornitoreNome) FROM Merce)"
            cmdMerce = New OleDb.OleDbCommand(SQLStringa, objConnection)
            readerMerce = cmdMerce.ExecuteReader()

            ' This lookup filters only on the name 'Brands', not on category_type, and takes
            ' column 0 of the first row returned.
            SQLStringaMerce = "SELECT * FROM " & TextBoxIkaShopTab.Text & "hikashop_category WHERE category_name='Brands'"

            cmdCategoryParent = New MySqlCommand(SQLStringaMerce, MyConnection)
            readerCategoryParent = cmdCategoryParent.ExecuteReader
            readerCategoryParent.Read()
            categoryParent = readerCategoryParent(0)
            readerCategoryParent.Close()

            ' readerMerce stays open on the OleDb connection throughout the loop. Each MySQL
            ' reader is closed before the next command runs on MyConnection, including the insert
            ' inside AggiungiProduttore.
            For i = 0 To totaleMerce - 1 Step 1
                readerMerce.Read()
                ProgressBar4.Value += 1
                'Cercare se esiste la categoria
                SQLStringaMerce = "SELECT count(*) FROM " & TextBoxIkaShopTab.Text & "hikashop_category WHERE category_name=@Marchio AND category_parent_id=" & categoryParent
                cmdCategoryParent = New MySqlCommand(SQLStringaMerce, MyConnection)
                ' ToString turns a null supplier name into an empty string, which is then looked
                ' up and inserted like any other name.
                cmdCategoryParent.Parameters.AddWithValue("@Marchio", readerMerce(0).ToString)
                readerCategoryParent = cmdCategoryParent.ExecuteReader
                readerCategoryParent.Read()
                MarchioPresente = readerCategoryParent(0)
                readerCategoryParent.Close()

                'Se non la trova la inserisce
                If MarchioPresente = 0 Then
                    AggiungiProduttore(readerMerce(0).ToString, "", MyConnection)
                End If

            Next
            readerMerce.Close()
        End If
        If MyConnection.State = ConnectionState.Open Then
            MyConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Builds a digit string from the current year, month, day, hour, minute, second and
    ''' millisecond. Month through second get a leading '0' when below 10, so month 3 gives '03' and
    ''' second 7 gives '07'. Milliseconds are not padded: 42 ms adds '42' and 5 ms adds '5'. Two
    ''' calls within the same millisecond return the same string.
    ''' </summary>
    Function nameKey()
        Dim Mese As String, Giorno As String, Ora As String, Minuto As String, Secondo As String
        Mese = ""
        Giorno = ""
        Ora = ""
        Minuto = ""
        Secondo = ""

        If Date.Today.Month < 10 Then
            ' Assigning 0 to a String stores the text '0', which becomes the padding digit.
            Mese = 0
        End If
        If Date.Today.Day < 10 Then
            Giorno = 0
        End If
        If Date.Now.Hour < 10 Then
            Ora = 0
        End If
        If Date.Now.Minute < 10 Then
            Minuto = 0
        End If
        If Date.Now.Second < 10 Then
            Secondo = 0
        End If
        ' Year and month come from Date.Today, while the remaining parts come from separate
        ' Date.Now reads.
        Return Date.Today.Year & Mese & Date.Today.Month & Giorno & Date.Now.Day & Ora & Date.Now.Hour & Minuto & Date.Now.Minute & Secondo & Date.Now.Second & Date.Now.Millisecond
    End Function

    Private Sub ComboBoxCatFiltroNome_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxCatFiltroNome.SelectedIndexChanged
        ' Aligns the filter ID combo with the chosen filter category name.
        ComboBoxCatFiltroID.SelectedIndex = ComboBoxCatFiltroNome.SelectedIndex
    End Sub

    Private Sub ComboBoxForFiltroNome_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxForFiltroNome.SelectedIndexChanged
        ' Aligns the filter ID combo with the chosen manufacturer name.
        ComboBoxForFiltroID.SelectedIndex = ComboBoxForFiltroNome.SelectedIndex
    End Sub

    ''' <summary>
    ''' Uploads the picture of the selected online product, named in TextBoxNomeImmagine, from the
    ''' path in TextBoxPercorsoImmagine.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        ' Both checks run before any upload, so neither a file transfer nor a query starts when
        ' either one fails.
        If PictureBoxCollegamento.BackColor = Color.Red Then
            MsgBox("La Connessione non è attiva!", MsgBoxStyle.Exclamation)
            Return
        End If
        If TextBox6.Text = "" Then
            MsgBox("Nessun prodotto selezionato!", MsgBoxStyle.Exclamation)
            Return
        End If
        ModificaImmagine()
    End Sub

    ''' <summary>
    ''' Sends the file at Percorso by FTP to the shop's image folder, under the name Nome, on the host
    ''' of the shop database with the account of TextBoxUsername and TextBoxPassword. The folder is
    ''' the one that ComboBoxUrlImmagine shows under TextBoxWebClient.
    ''' </summary>
    Private Sub FTPLoad(ByVal Percorso As String, ByVal Nome As String)
        Dim ftp As New System.Net.WebClient()
        ftp.Credentials = New System.Net.NetworkCredential(TextBoxUsername.Text, TextBoxPassword.Text)
        ftp.UploadFile("ftp://" & TextBoxDBHost.Text & "/images/com_hikashop/upload/" & Nome, Percorso)
    End Sub

    ''' <summary>
    ''' Sends the same file to the thumbnails folder beside it.
    ''' </summary>
    Private Sub FTPLoadThumbnails(ByVal Percorso As String, ByVal Nome As String)
        Dim ftp As New System.Net.WebClient()
        ftp.Credentials = New System.Net.NetworkCredential(TextBoxUsername.Text, TextBoxPassword.Text)
        ' Sends the same source file under the same name, so the thumbnail is a full copy of the
        ' picture, not a resized one.
        ftp.UploadFile("ftp://" & TextBoxDBHost.Text & "/images/com_hikashop/upload/thumbnails/" & Nome, Percorso)
    End Sub
End Class
