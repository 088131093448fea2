' Keeps a MySQL shop's category tree numbered and connects the form's image buttons to shop
' actions. Login checks the credentials in the settings boxes and turns PictureBoxCollegamento
' green. It then creates missing categories and producers, renumbers the tree and loads the lists,
' in that order. PictureBoxCollegamento's back colour is the shared connection flag: the action
' buttons refuse to run while it is red, and each colour change swaps PictureBox9's image. Buttons
' 3 to 8 each play the click sound when clicked and show ErrorImage under the mouse, InitialImage
' otherwise.
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports System.Net.Mail
Imports System.Data
Imports System.IO.Ports
Imports System.Drawing
Imports System.Drawing.Bitmap
Imports System.Drawing.Color
Imports System.Drawing.Imaging
Imports System.Drawing.Rectangle
Imports System.Drawing.Image
Imports IMAPI_CDBurner
Imports System.Security.Cryptography
Imports System.Data.SqlClient

Partial Public Class ecommerce
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses below can attach their click and hover
    ''' handlers to these boxes.
    ''' </summary>
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox8 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox

    REM ###################################################################################################
    ''' <summary>
    ''' Rebuilds the nested-set numbers (category_left/category_right) of hikashop_category. Tax
    ''' rows take the low numbers, then product categories, then brands. Each product or brand
    ''' category is placed as a leaf directly under its root, sorted by name.
    ''' </summary>
    Private Sub SistemaTABCategoryLeftRight()

        Dim Comando1, Comando2, Comando3, Comando4, Comando5, Comando6, Comando7, Comando8, Comando9 As MySqlCommand
        Dim dtrReader1, dtrReader3, dtrReader4, dtrReader5, dtrReader7 As MySqlDataReader
        Dim adapter2, adapter6, adapter7, adapter8 As MySqlDataAdapter
        Dim SqlSQLBase As Object


        Dim cat_n, scat_n, brand_n, tottb_n, maxleft_n, left_n, right_n, statleft_n, pos_n, catleft_n As Integer
        Dim actfid As Integer
        Dim ConnessioneCreata As MySqlConnection = New MySqlConnection("Data Source=" & TextBoxDBHost.Text & ";Database=" & TextBoxDBName.Text & ";User=" & TextBoxDBUser.Text & ";Password=" & TextBoxDBPass.Text & ";Connect Timeout=5;")
        ' A second connection is needed because the first one holds an open reader during both
        ' loops, and the MySQL connector refuses other commands on a connection while a reader is
        ' open.
        Dim ConnessioneCreata2 As MySqlConnection = New MySqlConnection("Data Source=" & TextBoxDBHost.Text & ";Database=" & TextBoxDBName.Text & ";User=" & TextBoxDBUser.Text & ";Password=" & TextBoxDBPass.Text & ";Connect Timeout=5;")
        ProgressBar4.Value = 0
        left_n = 0
        cat_n = 0
        catleft_n = 0
        tottb_n = 0
        scat_n = 0
        right_n = 0
        statleft_n = 0
        maxleft_n = 0
        brand_n = 0
        pos_n = 0
        actfid = 0

        Try
        If ConnessioneCreata.State = ConnectionState.Closed Then ConnessioneCreata.Open()
        If ConnessioneCreata2.State = ConnectionState.Closed Then ConnessioneCreata2.Open()


        ' Every table name is the text of TextBoxIkaShopTab used as a prefix on hikashop_category.
        SqlSQLBase = "SELECT count(*) FROM " & TextBoxIkaShopTab.Text & "hikashop_category WHERE category_type='tax' and category_name<>'taxation category'"
        Comando5 = New MySqlCommand(SqlSQLBase, ConnessioneCreata)
        dtrReader5 = Comando5.ExecuteReader()
        dtrReader5.Read()
        scat_n = dtrReader5.Item(0)

        ' tottb_n reserves 3 numbers plus 2 for each tax row counted; with 2 tax rows it is 3 + 4
        ' = 7.
        tottb_n = 3 + (scat_n * 2)
        dtrReader5.Close()


        SqlSQLBase = "SELECT count(*) FROM " & TextBoxIkaShopTab.Text & "hikashop_category WHERE category_type='product' and category_name<>'Categorie'"
        Comando4 = New MySqlCommand(SqlSQLBase, ConnessioneCreata)
        dtrReader4 = Comando4.ExecuteReader()
        dtrReader4.Read()
        cat_n = dtrReader4.Item(0)

        ' left_n follows the product block, which takes 2 numbers per product category: with
        ' tottb_n = 7 and 3 categories it is 7 + 1 + 6 = 14.
        left_n = tottb_n + 1 + (cat_n * 2)
        dtrReader4.Close()


        SqlSQLBase = "SELECT count(*) FROM " & TextBoxIkaShopTab.Text & "hikashop_category WHERE category_type='manufacturer' and category_name<>'Brands'"
        Comando3 = New MySqlCommand(SqlSQLBase, ConnessioneCreata)
        dtrReader3 = Comando3.ExecuteReader()
        dtrReader3.Read()
        brand_n = dtrReader3.Item(0)

        ' maxleft_n is where the brand block ends: with left_n = 14 and 2 brands it is 14 + 1 + 4
        ' = 19, the same value pos_n reaches after the brand loop.
        maxleft_n = left_n + 1 + (brand_n * 2)
        dtrReader3.Close()


        REM ***************************************************************************

        right_n = left_n
        ' Only status, product and manufacturer rows are written in this method. Tax rows are
        ' counted to size the blocks but are never updated.
        statleft_n = tottb_n

        ' With the example numbers, every status row except 'order status' gets left 7 and right
        ' 14, and the next update gives 'order status' the same two numbers in swapped places.
        SqlSQLBase = "UPDATE " & TextBoxIkaShopTab.Text & "hikashop_category SET category_left=" & statleft_n & ", category_right=" & right_n & " WHERE category_type='status' and category_name<>'order status'"
        Comando6 = New MySqlCommand(SqlSQLBase, ConnessioneCreata)
        adapter6 = Comando6.ExecuteScalar()

        SqlSQLBase = "UPDATE " & TextBoxIkaShopTab.Text & "hikashop_category SET category_left=" & right_n & ", category_right=" & statleft_n & " WHERE category_type='status' and category_name='order status'"
        Comando7 = New MySqlCommand(SqlSQLBase, ConnessioneCreata)
        adapter7 = Comando7.ExecuteScalar()

        ' Uses the same filter as the count above, so the loop reads one row per counted category.
        ' If the table changes between the two queries, the loop can read past the last row, and
        ' Item(0) then fails.
        SqlSQLBase = "SELECT * FROM " & TextBoxIkaShopTab.Text & "hikashop_category WHERE category_type='product' and category_name<>'Categorie' ORDER BY category_name"
        Comando1 = New MySqlCommand(SqlSQLBase, ConnessioneCreata)
        dtrReader1 = Comando1.ExecuteReader()

        pos_n = tottb_n + 1
        ' With zero categories the loop body never runs and pos_n stays at tottb_n + 1.
        For a As Integer = 0 To cat_n - 1 Step 1
            dtrReader1.Read()

            ' The first column of the SELECT * row is used as category_id. Categories are numbered
            ' in name order, ordering 1, 2, 3…, each a leaf whose right is its left plus 1: (8,9),
            ' (10,11), (12,13) in the example.
            SqlSQLBase = "UPDATE " & TextBoxIkaShopTab.Text & "hikashop_category SET category_ordering=" & (a + 1) & ", category_left=" & pos_n & ", category_right=" & (pos_n + 1) & " WHERE category_id=" & dtrReader1.Item(0) & ""
            Dim ComandoP As MySqlCommand = New MySqlCommand(SqlSQLBase, ConnessioneCreata2)
            Dim adapterP As MySqlDataAdapter = ComandoP.ExecuteScalar()
            pos_n = pos_n + 2
        Next
        dtrReader1.Close()
        REM ***************************************************************************

        SqlSQLBase = "UPDATE " & TextBoxIkaShopTab.Text & "hikashop_category SET category_right=" & pos_n & " WHERE  category_type='product' and category_name='Categorie' "
        Comando8 = New MySqlCommand(SqlSQLBase, ConnessioneCreata2)
        adapter8 = Comando8.ExecuteScalar()


        SqlSQLBase = "SELECT * FROM " & TextBoxIkaShopTab.Text & "hikashop_category WHERE category_type='manufacturer' and category_name<>'Brands' ORDER BY category_name"
        Comando9 = New MySqlCommand(SqlSQLBase, ConnessioneCreata)
        dtrReader7 = Comando9.ExecuteReader()
        ' Brand leaves start just after left_n: with two brands they get (15,16) and (17,18), and
        ' pos_n ends at 19.
        pos_n = left_n + 1
        For a As Integer = 0 To brand_n - 1 Step 1
            dtrReader7.Read()

            SqlSQLBase = "UPDATE " & TextBoxIkaShopTab.Text & "hikashop_category SET category_ordering=" & (a + 1) & ", category_left=" & pos_n & ", category_right=" & (pos_n + 1) & " WHERE category_id=" & dtrReader7.Item(0) & ""
            Dim ComandoX As MySqlCommand = New MySqlCommand(SqlSQLBase, ConnessioneCreata2)
            Dim adapterX As MySqlDataAdapter = ComandoX.ExecuteScalar()
            pos_n = pos_n + 2
        Next
        dtrReader7.Close()

        ' The 'Brands' root gets left = left_n (14) and right = pos_n (19) in the example.
        SqlSQLBase = "UPDATE " & TextBoxIkaShopTab.Text & "hikashop_category SET category_left=" & right_n & ", category_right=" & pos_n & " WHERE  category_type='manufacturer' and category_name='Brands' "
        Comando2 = New MySqlCommand(SqlSQLBase, ConnessioneCreata2)
        adapter2 = Comando2.ExecuteScalar()
        Finally
            ConnessioneCreata.Dispose()
            ConnessioneCreata2.Dispose()
        End Try


    End Sub











    REM ###################################################################################################
    REM OnClick
    Private Sub PictureBox4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox4.Click
        Principale.Audio("Click")
        aggCategoria()
    End Sub
    Private Sub PictureBox4_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox4.MouseEnter
        ' The ErrorImage slot holds the hover picture for this button, and the MouseLeave handler
        ' restores InitialImage.
        PictureBox4.Image = PictureBox4.ErrorImage
    End Sub
    Private Sub PictureBox4_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox4.MouseLeave
        PictureBox4.Image = PictureBox4.InitialImage
    End Sub


    Private Sub PictureBox3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox3.Click
        Principale.Audio("Click")
        ' The account is saved before Login, so Login reads the newly saved settings boxes.
        SalvaAccount()
        Login()
    End Sub
    Private Sub PictureBox3_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox3.MouseEnter
        PictureBox3.Image = PictureBox3.ErrorImage
    End Sub
    Private Sub PictureBox3_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox3.MouseLeave
        PictureBox3.Image = PictureBox3.InitialImage
    End Sub
    Private Sub PictureBoxCollegamento_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBoxCollegamento.Click

    End Sub
    Private Sub PictureBoxCollegamento_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBoxCollegamento.BackColorChanged
        ' Red means not connected. Any other colour, including the green set by Login, shows
        ' PictureBox9's ErrorImage.
        If PictureBoxCollegamento.BackColor = System.Drawing.Color.Red Then
            PictureBox9.Image = PictureBox9.InitialImage
        Else
            PictureBox9.Image = PictureBox9.ErrorImage
        End If
    End Sub

    Private Sub PictureBox5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox5.Click
        Principale.Audio("Click")
        NUOVORIEMPI()
    End Sub
    Private Sub PictureBox5_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox5.MouseEnter
        PictureBox5.Image = PictureBox5.ErrorImage
    End Sub
    Private Sub PictureBox5_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox5.MouseLeave
        PictureBox5.Image = PictureBox5.InitialImage
    End Sub


    Private Sub PictureBox7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox7.Click
        Principale.Audio("Click")
        ' The connection indicator's colour is the only connection check done before the upload.
        If PictureBoxCollegamento.BackColor = Color.Red Then
            MsgBox("La Connessione non è attiva!", MsgBoxStyle.Exclamation)
            Return
        End If
        ' Each nested single-line If returns only when the value is zero and the user answers No.
        ' A zero price or quantity confirmed with Yes goes ahead.
        If NumericUpDown3.Value = 0 Then If MsgBox("Il Prezzo indicato è 0.00" & vbNewLine & "Procedere?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Return
        If NumericUpDown1.Value = 0 Then If MsgBox("La Quantità indicata è 0" & vbNewLine & "Procedere?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Return
        ' Moves the product into the e-commerce side, sends it online, then refreshes the views,
        ' in that order.
        SPOSTANUOVAinecommerce()
        SpostaOnLine()
        AggiornaTutto()
    End Sub
    Private Sub PictureBox7_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox7.MouseEnter
        PictureBox7.Image = PictureBox7.ErrorImage
    End Sub
    Private Sub PictureBox7_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox7.MouseLeave
        PictureBox7.Image = PictureBox7.InitialImage
    End Sub
    Private Sub PictureBox8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox8.Click
        Principale.Audio("Click")
        If PictureBoxCollegamento.BackColor = Color.Red Then
            MsgBox("La Connessione non è attiva!", MsgBoxStyle.Exclamation)
            Return
        End If
        ' An empty TextBox2 means no product is selected, and NumericUpDown2 must be at least 1
        ' before anything is taken back from the shop.
        If TextBox2.Text = "" Then
            MsgBox("Nessun prodotto selezionato!", MsgBoxStyle.Exclamation)
            Return
        End If
        If NumericUpDown2.Value < 1 Then
            MsgBox("Quantità non valida!", MsgBoxStyle.Exclamation)
            Return
        End If
        SPOSTANUOVAdaecommerce()
        ScaricaOnLine()
        AggiornaTutto()
    End Sub
    Private Sub PictureBox8_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox8.MouseEnter
        PictureBox8.Image = PictureBox8.ErrorImage
    End Sub
    Private Sub PictureBox8_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox8.MouseLeave
        PictureBox8.Image = PictureBox8.InitialImage
    End Sub
    Private Sub PictureBox6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox6.Click
        Principale.Audio("Click")
        If PictureBoxCollegamento.BackColor = Color.Red Then
            MsgBox("La Connessione non è attiva!", MsgBoxStyle.Exclamation)
            Return
        End If
        ' TextBox6 must name a product before its online data can be edited.
        If TextBox6.Text = "" Then
            MsgBox("Nessun prodotto selezionato!", MsgBoxStyle.Exclamation)
            Return
        End If
        ModificaDatiOnline()
    End Sub
    Private Sub PictureBox6_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox6.MouseEnter
        PictureBox6.Image = PictureBox6.ErrorImage
    End Sub
    Private Sub PictureBox6_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox6.MouseLeave
        PictureBox6.Image = PictureBox6.InitialImage
    End Sub

    ''' <summary>
    ''' Connects to the shop database named in the settings boxes. On success the indicator turns
    ''' green, the local goods types and suppliers are created online where missing, and the lists
    ''' and both grids are loaded; otherwise it stays red.
    ''' </summary>
    Private Sub Login()
        ' The indicator is set to red first, so every early exit below leaves the buttons blocked.
        PictureBoxCollegamento.BackColor = Color.Red
        ConnessioneInternet()
        ' Connessione is read right after ConnessioneInternet runs, and when it is False nothing
        ' touches the shop database.
        If Connessione = False Then
            MsgBox("Nessuna connessione Internet!", MsgBoxStyle.Critical)
            Exit Sub
        End If
        Dim objConnOnline As New MySqlConnection("Data Source=" & TextBoxDBHost.Text & ";Database=" & TextBoxDBName.Text & ";User=" & TextBoxDBUser.Text & ";Password=" & TextBoxDBPass.Text & ";Connect Timeout=5;")
        Try
            ' Opening and then closing at once only tests the host, database and credentials. A
            ' failure shows the connector's message and leaves the indicator red.
            objConnOnline.Open()
            objConnOnline.Close()
        Catch ex As Exception
            MsgBox("Connessione al negozio online non riuscita!" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
            Exit Sub
        End Try
        ' The creation steps run before the renumbering, so any category rows they insert are
        ' counted and given left/right numbers before the lists and grids are filled.
        PictureBoxCollegamento.BackColor = Color.Green
        CreaCategorieOnlineDaTipologia()
        CreaProduttoriOnlineDaMerce()
        SistemaTABCategoryLeftRight()
        RiempiCategorieOnline()
        RiempiFornitoriOnline()
        AggiornaTutto()
    End Sub
End Class
