' Links a local Jet warehouse database with an online shop's MySQL database. The form lists the
' chosen warehouse's items from Table20 in one grid and the shop's products in another, and sends
' items online. Local work shares the single OleDb connection field: each routine opens it if it
' is closed and closes it at the end. Each online routine builds its own MySQL connection from the
' host, name, user and password boxes, and uses TextBoxIkaShopTab as the table-name prefix. Reader
' loops are bounded by a count(*) that runs just before with the same filter and also sets the
' progress bar maximum.
Imports System.Data.OleDb
Imports System
Imports System.IO
Imports MySql.Data.MySqlClient
Imports Microsoft.Office.Interop
Partial Public Class ecommerce
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Built when the form is created, so the database path comes from Principale.TextBox5 as it is
    ''' at that moment; changing the box later does not affect this form.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    Dim Connessione As Boolean

    Friend WithEvents ComboBoxNomeMag As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBoxCollegamento As System.Windows.Forms.PictureBox
    Friend WithEvents TextBoxPassword As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxUsername As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxDBPass As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxDBName As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxDBHost As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxIDMag As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridViewOnline As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewMagazzino As System.Windows.Forms.DataGridView
    Friend WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents TextBoxDBUser As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxWebAdmin As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxWebClient As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxIkaShopTab As System.Windows.Forms.TextBox
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label


    ''' <summary>
    ''' Until Login reaches the shop database the indicator stays red, so the online actions refuse
    ''' to run. The local side is ready at once: the saved account, the VAT rates, the warehouses
    ''' (goods put online move to the 'ecommerce' one, whose ID goes to TextBoxIDmagazzino) and the
    ''' 2.0 flag that makes the online sales update the stock of Table20 as CaricoMerce does.
    ''' </summary>
    Private Sub ecommerce_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Red is the state that the online routines and buttons test for, and they refuse to run
        ' while it is set.
        PictureBoxCollegamento.BackColor = Color.Red
        CaricaAccount()
        ' Both VAT combos get the same four rates in the same order.
        ComboBox1.Items.AddRange(New Object() {Principale.IVA1.Text, Principale.IVA2.Text, Principale.IVA3.Text, Principale.IVA4.Text})
        ComboBox4.Items.AddRange(New Object() {Principale.IVA1.Text, Principale.IVA2.Text, Principale.IVA3.Text, Principale.IVA4.Text})
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' The names and IDs go into two combos in the same order, so an index in ComboBoxNomeMag
        ' finds its ID at the same index in ComboBoxIDMag. The 'ecommerce' warehouse is left out
        ' of the list because it is the target, not a source.
        Dim reader As OleDbDataReader = New OleDbCommand("SELECT ID,Nome FROM Magazzino WHERE Nome<>'ecommerce' ORDER BY Nome", objConnection).ExecuteReader
        While reader.Read()
            ComboBoxNomeMag.Items.Add(reader.Item(1))
            ComboBoxIDMag.Items.Add(reader.Item(0))
        End While
        reader.Close()
        ' Convert.ToString gives an empty string when no 'ecommerce' row exists, rather than
        ' throwing.
        TextBoxIDmagazzino.Text = Convert.ToString(New OleDbCommand("SELECT ID FROM Magazzino WHERE Nome='ecommerce'", objConnection).ExecuteScalar)
        ' The flag is set only when exactly one row has CODICE '2.0'; zero or several rows leave
        ' controlloDUE_ZERO unchanged.
        If New OleDbCommand("SELECT count(*) FROM Table19 WHERE CODICE='2.0'", objConnection).ExecuteScalar = 1 Then controlloDUE_ZERO = 1
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' Picking the first warehouse fills the local grid through ComboBoxNomeMag_SelectedIndexChanged.
        If ComboBoxNomeMag.Items.Count > 0 Then ComboBoxNomeMag.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Makes sure every local goods type in TipologieMerce exists as a shop category under the
    ''' parent category named 'Categorie', and adds only the missing ones.
    ''' </summary>
    Private Sub CreaCategorieOnlineDaTipologia()
        Dim TipoReader As OleDbDataReader
        Dim ComTipo As OleDbCommand
        Dim VarCatTipo As Integer
        Dim SQLTipo As Object
        ' Same connection string as the other online routines, with a 5-second connect timeout so
        ' that an unreachable host fails fast.
        Dim objConnOnline As MySqlConnection = New MySqlConnection("Data Source=" & TextBoxDBHost.Text & ";Database=" & TextBoxDBName.Text & ";User=" & TextBoxDBUser.Text & ";Password=" & TextBoxDBPass.Text & ";Connect Timeout=5;")
        Dim CmdOnline As MySqlCommand
        Dim OnlineReader As MySqlDataReader
        Dim CheckCount As Integer
        Dim SQLOnline As Object
        Dim VarCTipolo As Integer
        Dim NomeCategoria As String = ""
        Dim IDParentCat As Integer
        Dim CheckExistantCategoria As MySqlCommand
        Dim ReaderExistantCategoria As MySqlDataReader
        Dim ExistantCategoria As Integer
        Dim DelCount As Integer


        ProgressBar4.Value = 0
        NomeCategoria = ""
        DelCount = 0
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        If objConnOnline.State = ConnectionState.Closed Then objConnOnline.Open()

        SQLTipo = "SELECT Count(*) FROM TipologieMerce"
        ComTipo = New OleDbCommand(SQLTipo, objConnection)
        TipoReader = ComTipo.ExecuteReader
        TipoReader.Read()
        ' The type count bounds the loop below and sets ProgressBar4, so each Read in the loop
        ' matches one type row.
        VarCatTipo = TipoReader.Item(0)
        TipoReader.Close()

        If VarCatTipo > 0 Then
            ProgressBar4.Maximum = VarCatTipo


            SQLTipo = "SELECT * FROM TipologieMerce"
            ComTipo = New OleDbCommand(SQLTipo, objConnection)
            TipoReader = ComTipo.ExecuteReader

            SQLOnline = "SELECT * FROM " & TextBoxIkaShopTab.Text & "hikashop_category" & " WHERE category_name='" & "Categorie" & "'"
            CmdOnline = New MySqlCommand(SQLOnline, objConnOnline)
            OnlineReader = CmdOnline.ExecuteReader
            OnlineReader.Read()
            ' The parent ID is taken from the first column of the row named 'Categorie'; if there
            ' is no such row, Read returns False and this access throws.
            IDParentCat = OnlineReader.Item(0)
            OnlineReader.Close()


            For VarCTipolo = 0 To VarCatTipo - 1
                TipoReader.Read()
                ProgressBar4.Value += 1

                ' Existence is checked by name within that parent only, so a category with the
                ' same name under another parent does not stop the insert.
                SQLOnline = "SELECT count(*) FROM " & TextBoxIkaShopTab.Text & "hikashop_category WHERE category_name=@nome AND category_parent_id=@parent"

                CheckExistantCategoria = New MySqlCommand(SQLOnline, objConnOnline)
                CheckExistantCategoria.Parameters.AddWithValue("@nome", TipoReader.Item(1).ToString)
                CheckExistantCategoria.Parameters.AddWithValue("@parent", IDParentCat)
                ReaderExistantCategoria = CheckExistantCategoria.ExecuteReader
                ReaderExistantCategoria.Read()
                ExistantCategoria = ReaderExistantCategoria.Item(0)
                ReaderExistantCategoria.Close()

                If ExistantCategoria = 0 Then
                    ' The type name comes from the second column and has its single quotes doubled
                    ' before it is passed on; the second argument is an empty string.
                    AggiungiCategoria(Replace(TipoReader.Item(1).ToString, "'", "''"), "", objConnOnline)
                End If

            Next
            TipoReader.Close()
        End If
        If objConnOnline.State = ConnectionState.Open Then objConnOnline.Close()

    End Sub


    Private Sub ComboBoxNomeMag_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBoxNomeMag.KeyPress
        ' Swallowing every key stops typed text in the name combo, so a selection always comes
        ' from the list and its index stays aligned with ComboBoxIDMag.
        e.Handled = True
    End Sub

    Private Sub ComboBoxNomeMag_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxNomeMag.SelectedIndexChanged
        ' Keeps the ID combo on the same index, because NUOVORIEMPI filters by ComboBoxIDMag.Text.
        ComboBoxIDMag.SelectedIndex = ComboBoxNomeMag.SelectedIndex
        'Fa anche l'aggiornamento
        NUOVORIEMPI()
    End Sub

    ''' <summary>
    ''' Turns a shop tax category ID into a whole VAT percent. It reads the category's fourth
    ''' column, strips 'IVA ' and '%', and truncates with Int; for example 'IVA 22%' gives 22. Text
    ''' that is not numeric after stripping gives 0.
    ''' </summary>
    Public Function RicavaIvaOnline(ByVal IDiva)
        Dim CmdOnline As MySqlCommand
        Dim OnlineReader As MySqlDataReader
        Dim SQLOnline As Object

        Dim IVA As String

        ' An ID of 0 returns 0 at once without opening a connection.
        If IDiva = 0 Then Return 0

        '### NUOVO PER PHPTOMYSQL

        Dim objConnOnline As MySqlConnection = New MySqlConnection("Data Source=" & TextBoxDBHost.Text & ";Database=" & TextBoxDBName.Text & ";User=" & TextBoxDBUser.Text & ";Password=" & TextBoxDBPass.Text & ";Connect Timeout=5;")
        Try
        If objConnOnline.State = ConnectionState.Closed Then objConnOnline.Open()
        SQLOnline = "SELECT * FROM " & TextBoxIkaShopTab.Text & "hikashop_category" & " WHERE category_id=@id"
        CmdOnline = New MySqlCommand(SQLOnline, objConnOnline)
        CmdOnline.Parameters.AddWithValue("@id", IDiva)
        OnlineReader = CmdOnline.ExecuteReader

        OnlineReader.Read()
        IVA = OnlineReader.Item(3).ToString.Replace("IVA ", "").Replace("%", "")
        OnlineReader.Close()
        If IsNumeric(IVA) = False Then
            IVA = 0
        Else
            IVA = Int(IVA)
        End If
        If objConnOnline.State = ConnectionState.Open Then objConnOnline.Close()
        Return IVA
        Finally
            If OnlineReader IsNot Nothing Then OnlineReader.Close()
            objConnOnline.Close()
        End Try
    End Function

    ''' <summary>
    ''' Fills the online grid with shop products that match the filter checkboxes, using the shop's
    ''' product table and one tax lookup per row.
    ''' </summary>
    Private Sub CaricaMagazzinoOnLine()
        Dim VarCMagOn As Integer
        Dim CmdOnline As MySqlCommand
        Dim OnlineReader As MySqlDataReader
        Dim SQLOnline As Object
        Dim VarC2 As Integer
        Dim IVAIK As Integer
        ' ' WHERE 1' is always true, so each optional filter can simply append ' AND ...', and
        ' with no filters every product is selected.
        Dim WHERE As String = " WHERE 1"


        If CheckBox3.Checked = True Then
            WHERE = WHERE & " AND product_category_id=@cat "
        End If
        If CheckBox4.Checked = True Then
            WHERE = WHERE & " AND product_manufacturer_id=@for "
        End If
        If CheckBox5.Checked = True Then
            WHERE = WHERE & " AND product_description LIKE @desc "
        End If
        ' When CheckBox6 is unchecked, products with quantity 0 or -1 are both excluded.
        If CheckBox6.Checked = False Then
            WHERE = WHERE & " AND product_quantity<>0"
        End If
        If CheckBox6.Checked = False Then
            WHERE = WHERE & " AND product_quantity<>-1"
        End If

        ' The filter is built first, but nothing is queried while the indicator is red.
        If PictureBoxCollegamento.BackColor = Color.Red Then Exit Sub
        Label16.Text = "Q.tà : "

        DataGridViewOnline.Rows.Clear()

        '### NUOVO PER PHPTOMYSQL

        Dim objConnOnline As MySqlConnection = New MySqlConnection("Data Source=" & TextBoxDBHost.Text & ";Database=" & TextBoxDBName.Text & ";User=" & TextBoxDBUser.Text & ";Password=" & TextBoxDBPass.Text & ";Connect Timeout=5;")
        If objConnOnline.State = ConnectionState.Closed Then objConnOnline.Open()
        SQLOnline = "SELECT count(*) FROM " & TextBoxIkaShopTab.Text & "hikashop_product" & WHERE
        CmdOnline = New MySqlCommand(SQLOnline, objConnOnline)
        ' The same parameters are bound to both the count query and the select, so the count
        ' matches the rows the loop reads.
        If CheckBox3.Checked = True Then CmdOnline.Parameters.AddWithValue("@cat", ComboBoxCatFiltroID.Text)
        If CheckBox4.Checked = True Then CmdOnline.Parameters.AddWithValue("@for", ComboBoxForFiltroID.Text)
        If CheckBox5.Checked = True Then CmdOnline.Parameters.AddWithValue("@desc", "%" & TextBoxDescFiltro.Text & "%")
        OnlineReader = CmdOnline.ExecuteReader
        OnlineReader.Read()
        VarCMagOn = OnlineReader.Item(0)
        OnlineReader.Close()
        ProgressBar2.Maximum = VarCMagOn

        ProgressBar2.Value = 0
        If VarCMagOn > 0 Then
            SQLOnline = "SELECT * FROM " & TextBoxIkaShopTab.Text & "hikashop_product" & WHERE
            CmdOnline = New MySqlCommand(SQLOnline, objConnOnline)
            If CheckBox3.Checked = True Then CmdOnline.Parameters.AddWithValue("@cat", ComboBoxCatFiltroID.Text)
            If CheckBox4.Checked = True Then CmdOnline.Parameters.AddWithValue("@for", ComboBoxForFiltroID.Text)
            If CheckBox5.Checked = True Then CmdOnline.Parameters.AddWithValue("@desc", "%" & TextBoxDescFiltro.Text & "%")
            OnlineReader = CmdOnline.ExecuteReader
            For VarC2 = 0 To VarCMagOn - 1
                OnlineReader.Read()
                DataGridViewOnline.Rows.Add(1)
                ProgressBar2.Value += 1

                DataGridViewOnline.Rows.Item(VarC2).Cells(0).Value = OnlineReader.Item(0) 'PRIMARY KEY
                DataGridViewOnline.Rows.Item(VarC2).Cells(1).Value = OnlineReader.Item(4) 'product_code
                DataGridViewOnline.Rows.Item(VarC2).Cells(2).Value = OnlineReader.Item(5) 'product_name
                DataGridViewOnline.Rows.Item(VarC2).Cells(3).Value = OnlineReader.Item(2) 'product_quantity 
                DataGridViewOnline.Rows.Item(VarC2).Cells(4).Value = OnlineReader.Item(3) 'product_manufacturer_id 
                DataGridViewOnline.Rows.Item(VarC2).Cells(5).Value = RicavaCategoria(OnlineReader.Item(5))
                ' The tax ID is read from the thirteenth column; each row opens its own connection
                ' through RicavaIvaOnline.
                IVAIK = RicavaIvaOnline(OnlineReader.Item(12))
                ' The gross price is net plus the net divided by 100 times the percent, rounded to
                ' two decimals with banker's rounding; for example 100 at 22 gives 100 + 1 * 22 =
                ' 122.
                DataGridViewOnline.Rows.Item(VarC2).Cells(6).Value = Math.Round(OnlineReader.Item(45) + (OnlineReader.Item(45) / 100 * CInt(IVAIK)), 2, MidpointRounding.ToEven) 'product_price o 36
                DataGridViewOnline.Rows.Item(VarC2).Cells(7).Value = OnlineReader.Item(17) 'CUSTCODE
                DataGridViewOnline.Rows.Item(VarC2).Cells(8).Value = OnlineReader.Item(19) 'description 
                DataGridViewOnline.Rows.Item(VarC2).Cells(9).Value = OnlineReader.Item(51)

            Next
            OnlineReader.Close()
            ' Selecting row 0 is safe here because this branch runs only when at least one product
            ' was counted.
            DataGridViewOnline.Rows.Item(0).Cells(0).Selected = True
            Label16.Text = "Q.tà : " & VarCMagOn
            MsgBox("Prodotti trovati : " & VarCMagOn, MsgBoxStyle.Information)

        Else
            Label16.Text = "Q.tà : "
            MsgBox("Nessun Prodotto Caricato nel Web", MsgBoxStyle.Information)
        End If

        If objConnOnline.State = ConnectionState.Open Then objConnOnline.Close()


    End Sub

    ''' <summary>
    ''' Fills the local grid with Table20 items whose CampoN2 equals the selected warehouse ID.
    ''' Errors jump to the ERR label, which cleans up, tells the user and logs the error.
    ''' </summary>
    Private Sub NUOVORIEMPI()
        On Error GoTo ERR
        Dim varcont As Integer = 0
        Dim OleCom, OleCom2 As OleDbCommand
        Dim Datareader81, Datareader82 As OleDbDataReader
        Dim CritDisp As String = ""
        Dim Criterio4 As String = ""
        Dim Criterio As String = ""

        Dim FEED(500000)  'tolto (opt) di VB6
        Dim WHERE As String = ""
        Label17.Text = "Q.tà : "
        DataGridViewMagazzino.Rows.Clear()

        ' With CheckBox16 on, the radio buttons pick which field the TextBox14 text is matched
        ' against with LIKE, and single quotes are doubled. Unless CheckBox2 is checked, items
        ' with CampoN1 of 0 or less are excluded as well.
        If CheckBox16.Checked Then
            If RadioButton4.Checked Then Criterio = " AND CampoA10 LIKE '%" & TextBox14.Text.Replace("'", "''") & "%' " : WHERE = " WHERE "
            If RadioButton5.Checked Then Criterio = " AND CampoA3 LIKE '%" & TextBox14.Text.Replace("'", "''") & "%' "
            If RadioButton6.Checked Then Criterio = " AND CampoA6 LIKE '%" & TextBox14.Text.Replace("'", "''") & "%' "
            If RadioButton1.Checked Then Criterio = " AND CampoA1 LIKE '%" & TextBox14.Text.Replace("'", "''") & "%' "
            If CheckBox2.Checked = False Then Criterio = Criterio & " AND CampoN1>0" Else WHERE = ""
        Else
            WHERE = ""
        End If

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' The count uses the same criteria and warehouse ID as the select below, so the loop reads
        ' exactly TOTALERECORD rows.
        Dim countcommand As String = "SELECT count(*) FROM Table20 WHERE CampoN2=?" & Criterio
        OleCom2 = New OleDbCommand(countcommand, objConnection)
        OleCom2.Parameters.AddWithValue("?", ComboBoxIDMag.Text)
        Datareader82 = OleCom2.ExecuteReader
        Datareader82.Read()
        Dim TOTALERECORD As Integer = Datareader82.Item(0)
        Datareader82.Close()
        ' With no matching items the grid stays empty and the routine returns before any row 0 is
        ' selected.
        If TOTALERECORD = 0 Then
            Label17.Text = "Q.tà : "
            Exit Sub
        End If
        ProgressBar1.Maximum = TOTALERECORD
        ProgressBar1.Value = 0
        Dim CommandString As String = "SELECT * FROM Table20 WHERE CampoN2=?" & Criterio
        OleCom = New OleDbCommand(CommandString, objConnection)
        OleCom.Parameters.AddWithValue("?", ComboBoxIDMag.Text)
        Datareader81 = OleCom.ExecuteReader
        For varcont = 0 To TOTALERECORD - 1
            Datareader81.Read()
            DataGridViewMagazzino.Rows.Add(1)
            ProgressBar1.Value += 1
            'Codice Articolo
            DataGridViewMagazzino.Rows.Item(varcont).Cells(0).Value = Datareader81.Item(0)
            'Recupera Valore Merceologico
            DataGridViewMagazzino.Rows.Item(varcont).Cells(1).Value = Datareader81.Item(25)
            'Nome Articolo
            DataGridViewMagazzino.Rows.Item(varcont).Cells(2).Value = Datareader81.Item(2)
            'Valore MArca
            DataGridViewMagazzino.Rows.Item(varcont).Cells(3).Value = Datareader81.Item(46)
            'Codice a Barre
            DataGridViewMagazzino.Rows.Item(varcont).Cells(4).Value = Datareader81.Item(4)
            'Codice Ditta
            DataGridViewMagazzino.Rows.Item(varcont).Cells(5).Value = Datareader81.Item(22)
            'Quantita'
            DataGridViewMagazzino.Rows.Item(varcont).Cells(6).Value = Datareader81.Item(5)
            'IVA
            DataGridViewMagazzino.Rows.Item(varcont).Cells(7).Value = Datareader81.Item(6)
            ' Prezzo Listino           
            DataGridViewMagazzino.Rows.Item(varcont).Cells(8).Value = Datareader81.Item(7)
            'Prezzo Iva Assolta
            DataGridViewMagazzino.Rows.Item(varcont).Cells(9).Value = Datareader81.Item(8)
            'ID articolo/Codice Sconto
            DataGridViewMagazzino.Rows.Item(varcont).Cells(10).Value = Datareader81.Item(23)
            'IVA articolo/Prezzo Trade
            DataGridViewMagazzino.Rows.Item(varcont).Cells(11).Value = Datareader81.Item(9)
            ' Prezzo Ingrosso Iva Inclusa
            DataGridViewMagazzino.Rows.Item(varcont).Cells(12).Value = Datareader81.Item(10)
            'Prezzo Dettaglio
            DataGridViewMagazzino.Rows.Item(varcont).Cells(13).Value = Datareader81.Item(11)
            'Prezzo ingrosso IVA ESCLUSA
            DataGridViewMagazzino.Rows.Item(varcont).Cells(14).Value = Datareader81.Item(35) & Datareader81.Item(36) & Datareader81.Item(37) & Datareader81.Item(38)
            'Promo
            DataGridViewMagazzino.Rows.Item(varcont).Cells(15).Value = Datareader81.Item(12)

        Next

        Datareader81.Close()

        ' At least one row exists here, because a zero count left earlier.
        DataGridViewMagazzino.Rows.Item(0).Cells(0).Selected = True

        Label17.Text = "Q.tà : " & TOTALERECORD
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
Ritorna:
        Exit Sub
ERR:
        ' The readers are checked for Nothing because the error may happen before either one was
        ' created.
        If Datareader81 IsNot Nothing Then Datareader81.Close()
        If Datareader82 IsNot Nothing Then Datareader82.Close()
        If objConnection IsNot Nothing AndAlso objConnection.State = ConnectionState.Open Then objConnection.Close()
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        Dim logfile As String = (Application.StartupPath & "\Error.log")
        ' Each error appends one line to Error.log in the application folder, giving
        ' day/month/year, hour:minute, the error number, Erl and the description.
        File.AppendAllText(logfile, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)


    End Sub


    Private Sub ButtonWebClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonWebClient.Click
        If PictureBoxCollegamento.BackColor = Color.Red Then MsgBox("La Connessione non è attiva!", MsgBoxStyle.Exclamation) : Exit Sub
        ' Process.Start with the address from the text box opens it in the system's default
        ' handler.
        System.Diagnostics.Process.Start(TextBoxWebClient.Text)
    End Sub

    Private Sub ButtonWebAdmin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonWebAdmin.Click
        If PictureBoxCollegamento.BackColor = Color.Red Then MsgBox("La Connessione non è attiva!", MsgBoxStyle.Exclamation) : Exit Sub
        ' Same guard and launch as the client button, using the admin address.
        System.Diagnostics.Process.Start(TextBoxWebAdmin.Text)

    End Sub

    ''' <summary>
    ''' Shows the most recent saved shop account: the row with the highest ID gives the username
    ''' (second column) and password (third column). An empty table leaves both boxes unchanged.
    ''' </summary>
    Private Sub CaricaAccount()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim comando2 As OleDbCommand
        Dim SQL2 As Object
        Dim dataread3 As OleDbDataReader
        Dim reccount As Integer
        SQL2 = "SELECT count(*) FROM AccountEcommerce"
        comando2 = New OleDbCommand(SQL2, objConnection)
        dataread3 = comando2.ExecuteReader
        dataread3.Read()
        reccount = dataread3.Item(0)
        dataread3.Close()
        ' The count is taken first so that Read is never relied on when the table is empty.
        If reccount > 0 Then
            SQL2 = "SELECT * FROM AccountEcommerce ORDER BY ID DESC"
            comando2 = New OleDbCommand(SQL2, objConnection)
            dataread3 = comando2.ExecuteReader
            dataread3.Read()
            TextBoxUsername.Text = dataread3.Item(1)
            TextBoxPassword.Text = dataread3.Item(2)
            dataread3.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Saves the account typed in the boxes as a new row, but only when the table is empty or when
    ''' the newest row differs in username or password. This keeps the newest row equal to what
    ''' CaricaAccount shows.
    ''' </summary>
    Private Sub SalvaAccount()
        Dim reccount As Integer
        Dim SQL2 As Object
        Dim comando2 As OleDbCommand
        Dim dataread3 As OleDbDataReader
        Dim UserECOM As String = ""
        Dim PassECOM As String = ""

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        SQL2 = "SELECT count(*) FROM AccountEcommerce"
        comando2 = New OleDbCommand(SQL2, objConnection)
        dataread3 = comando2.ExecuteReader
        dataread3.Read()
        reccount = dataread3.Item(0)
        dataread3.Close()
        If reccount > 0 Then
            SQL2 = "SELECT * FROM AccountEcommerce ORDER BY ID DESC"
            comando2 = New OleDbCommand(SQL2, objConnection)
            dataread3 = comando2.ExecuteReader
            dataread3.Read()
            UserECOM = dataread3.Item(1)
            PassECOM = dataread3.Item(2)
            dataread3.Close()

        End If
        ' The empty Then branch means nothing is written when both values match the newest saved
        ' row.
        If UserECOM = TextBoxUsername.Text And PassECOM = TextBoxPassword.Text And reccount > 0 Then
        Else
            ' Values are inlined with single quotes doubled; the new row gets a higher ID and so
            ' becomes the one CaricaAccount reads.
            SQL2 = "INSERT INTO AccountEcommerce (UserECOM,PassECOM) VALUES ('" & TextBoxUsername.Text.Replace("'", "''") & "','" & TextBoxPassword.Text.Replace("'", "''") & "')"
            Dim command As OleDbCommand
            command = New OleDbCommand(SQL2, objConnection)
            Dim oleComAgg As OleDbDataAdapter
            oleComAgg = command.ExecuteScalar()

        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Putting an item online needs the connection indicator to be not red.
        If PictureBoxCollegamento.BackColor = Color.Red Then MsgBox("La Connessione non è attiva!", MsgBoxStyle.Exclamation) : Exit Sub

        ' A price or quantity of 0 is allowed only after the user confirms; answering No stops
        ' before anything runs.
        If NumericUpDown3.Value = 0 Then
            If MsgBox("Il Prezzo indicato è 0.00" & vbCrLf & "Procedere?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        End If
        If NumericUpDown1.Value = 0 Then
            If MsgBox("La Quantità indicata è 0" & vbCrLf & "Procedere?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        End If


        ' The three routines run in this order, and only after both confirmations have passed.
        SPOSTANUOVAinecommerce()
        SpostaOnLine()
        AggiornaTutto()

    End Sub


    ''' <summary>
    ''' Finds a shop category by exact name on a connection the caller supplies, which must already
    ''' be open, and returns its first column. If several categories share the name, the first row
    ''' returned is used.
    ''' </summary>
    Public Function RicavaIDtax(ByVal NomeTax, ByVal objConnection2)
        Dim CmdOnline As MySqlCommand
        Dim OnlineReader As MySqlDataReader
        Dim SQLOnline As Object
        Dim IDTAX As Integer

        '### NUOVO PER PHPTOMYSQL
        SQLOnline = "SELECT * FROM " & TextBoxIkaShopTab.Text & "hikashop_category" & " WHERE category_name=@nome"
        CmdOnline = New MySqlCommand(SQLOnline, objConnection2)
        CmdOnline.Parameters.AddWithValue("@nome", NomeTax)
        OnlineReader = CmdOnline.ExecuteReader

        OnlineReader.Read()
        IDTAX = OnlineReader.Item(0)
        OnlineReader.Close()

        Return IDTAX
    End Function

    ''' <summary>
    ''' Removes VAT from a gross price: gross / (1 + percent/100), rounded to three decimals with
    ''' midpoints away from zero. For example 122 at 22 gives 122 / 1.22 = 100.000.
    ''' </summary>
    Public Function Scorpora(ByVal PrezzoIvato, ByVal Ivak)
        'RICAVA IMPONIBILE DAL PREZZO IVATO
        Dim PrezzoIva As Double = CDbl(PrezzoIvato)
        ' CInt rounds the rate to a whole number, with halves going to the even value, so 22.5
        ' becomes 22 before the division.
        Dim Percentuale As Integer = CInt(Ivak)

        Dim Totale As Double

        Totale = PrezzoIva / (1 + (Percentuale / 100))

        Return Math.Round(Totale, 3, MidpointRounding.AwayFromZero)

    End Function


End Class
