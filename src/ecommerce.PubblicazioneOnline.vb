' Publishes the selected warehouse item to an online shop's MySQL tables and moves stock between
' warehouses in the local Table20 through OleDb. SpostaOnLine builds its connection and table
' prefix from form fields. It looks for a product with the same code and multibc value, then
' either adds to its quantity, rewrites it, or inserts it with its price row and category link.
' SPOSTANUOVAinecommerce uses RicavaIDmerce to turn the grid row's ID into a code. It lowers the
' source warehouse quantity, copies the source row into the destination warehouse by update or
' insert, closes objConnection and then calls SpostaLaMerce.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb

Imports MySql.Data.MySqlClient
Partial Public Class ecommerce
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Destination warehouse id, written as CampoN2 of the target Table20 row and used to find it.
    ''' </summary>
    Friend WithEvents TextBoxIDmagazzino As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Product code matched against product_code in the shop tables.
    ''' </summary>
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Product description, written to both product_description and product_meta_description.
    ''' </summary>
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxNomeProdotto As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Weight value; it is sent with a dot as decimal separator.
    ''' </summary>
    Friend WithEvents NumericUpDownKg As System.Windows.Forms.NumericUpDown
    ''' <summary>
    ''' VAT rate text, used both for the price passed through Scorpora and for the tax label lookup.
    ''' </summary>
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Weight unit text, written to product_weight_unit as entered.
    ''' </summary>
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox


    ''' <summary>
    ''' Sends the current form values to the shop: update when code and multibc already exist,
    ''' insert otherwise.
    ''' </summary>
    Private Sub SpostaOnLine()

        ' The connection string is concatenated from four text boxes, and Connect Timeout=5 makes
        ' an unreachable host fail within about five seconds; any exception still reaches the
        ' Finally below.
        Dim mySqlConnLiveShop As New MySql.Data.MySqlClient.MySqlConnection("Data Source=" & TextBoxDBHost.Text & ";Database=" & TextBoxDBName.Text & ";User=" & TextBoxDBUser.Text & ";Password=" & TextBoxDBPass.Text & ";Connect Timeout=5;")
        Try
        If mySqlConnLiveShop.State = ConnectionState.Closed Then mySqlConnLiveShop.Open()

        Dim commandSELECTCAT As MySql.Data.MySqlClient.MySqlCommand
        Dim strSELECTCAT As String
        ' Every table name is the text of TextBoxIkaShopTab followed by a fixed suffix, so a
        ' prefix "abc_" gives "abc_hikashop_product"; the box must hold the exact prefix.
        strSELECTCAT = "SELECT count(*) FROM " & TextBoxIkaShopTab.Text & "hikashop_product WHERE product_code=@product_code AND product_multibc=@product_multibc"
        commandSELECTCAT = New MySql.Data.MySqlClient.MySqlCommand(strSELECTCAT, mySqlConnLiveShop)
        commandSELECTCAT.Parameters.AddWithValue("@product_code", TextBox1.Text)
        commandSELECTCAT.Parameters.AddWithValue("@product_multibc", TextBoxIdentificativo.Text)
        Dim ReadSELECTCAT As MySql.Data.MySqlClient.MySqlDataReader = commandSELECTCAT.ExecuteReader()
        ReadSELECTCAT.Read()
        ' COUNT(*) always returns exactly one row, so Read needs no check; 0 leads to the insert
        ' branch, 1 or more to the update branch.
        Dim lastidprodotto1 As Integer = ReadSELECTCAT(0)
        ReadSELECTCAT.Close()
        Select Case lastidprodotto1
            Case Is > 0
                ' Yes changes only the stock: with 5 in the shop and 3 in NumericUpDown1 the
                ' product ends with 8, and all other fields stay as they are.
                If MsgBox("Aggiornare solo la quantità?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Dim mySqlCommand As MySql.Data.MySqlClient.MySqlCommand
                    Dim mySqlDataAdapter As MySql.Data.MySqlClient.MySqlDataAdapter
                    Dim strSQL As String
                    strSQL = "UPDATE " & TextBoxIkaShopTab.Text & "hikashop_product  SET product_quantity=(product_quantity+@quantita) WHERE product_code=@product_code AND product_multibc=@product_multibc"
                    mySqlCommand = New MySql.Data.MySqlClient.MySqlCommand(strSQL, mySqlConnLiveShop)
                    mySqlCommand.Parameters.AddWithValue("@quantita", NumericUpDown1.Value)
                    mySqlCommand.Parameters.AddWithValue("@product_code", TextBox1.Text)
                    mySqlCommand.Parameters.AddWithValue("@product_multibc", TextBoxIdentificativo.Text)
                    mySqlDataAdapter = mySqlCommand.ExecuteScalar
                Else
                    Dim mySqlCommandIDCAT As MySql.Data.MySqlClient.MySqlCommand
                    Dim mySqlDataAdapterIDCAT As MySql.Data.MySqlClient.MySqlDataAdapter
                    Dim strSQLIDCAT As String
                    strSQLIDCAT = "SELECT category_id FROM " & TextBoxIkaShopTab.Text & "hikashop_category WHERE category_name=@category_name AND category_type='manufacturer'"
                    mySqlCommandIDCAT = New MySql.Data.MySqlClient.MySqlCommand(strSQLIDCAT, mySqlConnLiveShop)
                    ' The manufacturer name comes from column 15 of the grid's current row, so a
                    ' row must be selected. A manufacturer category with that name must exist,
                    ' otherwise reading its id fails before any product row is changed.
                    mySqlCommandIDCAT.Parameters.AddWithValue("@category_name", DataGridViewMagazzino.Item(15, DataGridViewMagazzino.CurrentRow.Index).Value)
                    Dim myReaderIDCAT As MySql.Data.MySqlClient.MySqlDataReader = mySqlCommandIDCAT.ExecuteReader()
                    myReaderIDCAT.Read()
                    Dim idSONCAT As Integer = myReaderIDCAT(0)
                    myReaderIDCAT.Close()

                    Dim mySqlCommand As MySql.Data.MySqlClient.MySqlCommand
                    Dim mySqlDataAdapter As MySql.Data.MySqlClient.MySqlDataAdapter
                    Dim strSQL As String
                    strSQL = "UPDATE " & TextBoxIkaShopTab.Text & "hikashop_product  SET "
                    strSQL = strSQL & "product_alias=@nome,product_page_title=@nome,"
                    ' Quantity is still added to the stored value rather than overwritten, so a
                    ' full update also counts as a stock arrival.
                    strSQL = strSQL & "product_name=@nome,product_description=@descrizione,product_meta_description=@descrizione,product_quantity=(product_quantity+@quantita),"
                    ' The manufacturer id is concatenated as an integer literal; every other value
                    ' goes through parameters.
                    strSQL = strSQL & "product_sort_price=@prezzo,product_weight=@peso,product_weight_unit=@unita,product_tax_id=@tax_id,product_manufacturer_id=" & idSONCAT & ","
                    strSQL = strSQL & "product_category_id=@categoria,product_multibc=@product_multibc"
                    strSQL = strSQL & " WHERE product_code=@product_code AND product_multibc=@product_multibc"
                    mySqlCommand = New MySql.Data.MySqlClient.MySqlCommand(strSQL, mySqlConnLiveShop)
                    mySqlCommand.Parameters.AddWithValue("@nome", TextBoxNomeProdotto.Text)
                    mySqlCommand.Parameters.AddWithValue("@descrizione", TextBox3.Text)
                    mySqlCommand.Parameters.AddWithValue("@quantita", NumericUpDown1.Value)
                    ' Commas are replaced by dots so that a price formatted as "12,50" under a
                    ' comma-decimal culture reaches MySQL as "12.50".
                    mySqlCommand.Parameters.AddWithValue("@prezzo", Scorpora(NumericUpDown3.Value, ComboBox1.Text).ToString.Replace(",", "."))
                    mySqlCommand.Parameters.AddWithValue("@peso", NumericUpDownKg.Value.ToString.Replace(",", "."))
                    mySqlCommand.Parameters.AddWithValue("@unita", ComboBox2.Text)
                    ' The tax row is looked up by a label built from the rate text, so "22" in
                    ' ComboBox1 gives "IVA 22%".
                    mySqlCommand.Parameters.AddWithValue("@tax_id", RicavaIDtax("IVA " & ComboBox1.Text & "%", mySqlConnLiveShop))
                    mySqlCommand.Parameters.AddWithValue("@categoria", ComboBoxCategoriaID1.Text)
                    mySqlCommand.Parameters.AddWithValue("@product_code", TextBox1.Text)
                    mySqlCommand.Parameters.AddWithValue("@product_multibc", TextBoxIdentificativo.Text)
                    mySqlDataAdapter = mySqlCommand.ExecuteScalar

                    Dim commandSELECTPRODID As MySql.Data.MySqlClient.MySqlCommand
                    Dim strSELECTPRODID As String
                    ' product_id is read back because the UPDATE does not return it, and the price
                    ' and category rows below are keyed by it.
                    strSELECTPRODID = "SELECT product_id FROM " & TextBoxIkaShopTab.Text & "hikashop_product WHERE product_code=@product_code AND product_multibc=@product_multibc"
                    commandSELECTPRODID = New MySql.Data.MySqlClient.MySqlCommand(strSELECTPRODID, mySqlConnLiveShop)
                    commandSELECTPRODID.Parameters.AddWithValue("@product_code", TextBox1.Text)
                    commandSELECTPRODID.Parameters.AddWithValue("@product_multibc", TextBoxIdentificativo.Text)
                    Dim ReadCommandSELECTPRODID As MySql.Data.MySqlClient.MySqlDataReader = commandSELECTPRODID.ExecuteReader()
                    ReadCommandSELECTPRODID.Read()
                    Dim lastidprodotto As Integer = ReadCommandSELECTPRODID(0)
                    ReadCommandSELECTPRODID.Close()

                    Dim mySqlCommandPrezzo As MySql.Data.MySqlClient.MySqlCommand
                    Dim mySqlDataAdapterPrezzo As MySql.Data.MySqlClient.MySqlDataAdapter
                    Dim strSQLPrezzo As String
                    ' Every price row of the product is set to the same value, whatever its
                    ' currency.
                    strSQLPrezzo = "UPDATE " & TextBoxIkaShopTab.Text & "hikashop_price  SET price_value=@prezzo WHERE price_product_id=" & lastidprodotto
                    mySqlCommandPrezzo = New MySql.Data.MySqlClient.MySqlCommand(strSQLPrezzo, mySqlConnLiveShop)
                    mySqlCommandPrezzo.Parameters.AddWithValue("@prezzo", Scorpora(NumericUpDown3.Value, ComboBox1.Text).ToString.Replace(",", "."))
                    mySqlDataAdapterPrezzo = mySqlCommandPrezzo.ExecuteScalar

                    Dim mySqlCommandCATPROD As MySql.Data.MySqlClient.MySqlCommand
                    Dim mySqlDataAdapterCATPROD As MySql.Data.MySqlClient.MySqlDataAdapter
                    Dim strSQLCATPROD As String
                    ' Every category link of the product is replaced by the single category chosen
                    ' in ComboBoxCategoriaID1.
                    strSQLCATPROD = "UPDATE " & TextBoxIkaShopTab.Text & "hikashop_product_category  SET category_id=@categoria WHERE product_id=" & lastidprodotto
                    mySqlCommandCATPROD = New MySql.Data.MySqlClient.MySqlCommand(strSQLCATPROD, mySqlConnLiveShop)
                    mySqlCommandCATPROD.Parameters.AddWithValue("@categoria", ComboBoxCategoriaID1.Text)
                    mySqlDataAdapterCATPROD = mySqlCommandCATPROD.ExecuteScalar
                End If

                ' The same message is shown after both the quantity-only and the full update.
                MsgBox("Prodotto Aggiornato.", MsgBoxStyle.Information)
            Case Else

                Dim mySqlCommandIDCAT As MySql.Data.MySqlClient.MySqlCommand
                Dim mySqlDataAdapterIDCAT As MySql.Data.MySqlClient.MySqlDataAdapter
                Dim strSQLIDCAT As String
                ' The same manufacturer lookup as in the update branch, with the same need for a
                ' selected row and an existing category.
                strSQLIDCAT = "SELECT category_id FROM " & TextBoxIkaShopTab.Text & "hikashop_category WHERE category_name=@category_name AND category_type='manufacturer'"
                mySqlCommandIDCAT = New MySql.Data.MySqlClient.MySqlCommand(strSQLIDCAT, mySqlConnLiveShop)
                mySqlCommandIDCAT.Parameters.AddWithValue("@category_name", DataGridViewMagazzino.Item(15, DataGridViewMagazzino.CurrentRow.Index).Value)
                Dim myReaderIDCAT As MySql.Data.MySqlClient.MySqlDataReader = mySqlCommandIDCAT.ExecuteReader()
                myReaderIDCAT.Read()
                Dim idSONCAT As Integer = myReaderIDCAT(0)
                myReaderIDCAT.Close()

                Dim mySqlCommand As MySql.Data.MySqlClient.MySqlCommand
                Dim mySqlDataAdapter As MySql.Data.MySqlClient.MySqlDataAdapter

                Dim strSQL As String
                ' New products are always published, of type 'main' and condition 'NewCondition',
                ' and the name fills alias, page title and name alike.
                strSQL = "INSERT INTO " & TextBoxIkaShopTab.Text & "hikashop_product (product_published,product_type,product_alias,product_page_title,product_name,product_description,product_meta_description,product_quantity,product_code,product_sort_price,product_weight,product_weight_unit,product_tax_id,product_condition,product_manufacturer_id,product_category_id,product_multibc) VALUES (1,'main',@nome,@nome,@nome,@descrizione,@descrizione,@quantita,@product_code,@prezzo,@peso,@unita,@tax_id,'NewCondition'," & idSONCAT & ",@categoria,@product_multibc)"
                mySqlCommand = New MySql.Data.MySqlClient.MySqlCommand(strSQL, mySqlConnLiveShop)
                mySqlCommand.Parameters.AddWithValue("@nome", TextBoxNomeProdotto.Text)
                mySqlCommand.Parameters.AddWithValue("@descrizione", TextBox3.Text)
                mySqlCommand.Parameters.AddWithValue("@quantita", NumericUpDown1.Value)
                mySqlCommand.Parameters.AddWithValue("@product_code", TextBox1.Text)
                mySqlCommand.Parameters.AddWithValue("@prezzo", Scorpora(NumericUpDown3.Value, ComboBox1.Text).ToString.Replace(",", "."))
                mySqlCommand.Parameters.AddWithValue("@peso", NumericUpDownKg.Value.ToString.Replace(",", "."))
                mySqlCommand.Parameters.AddWithValue("@unita", ComboBox2.Text)
                mySqlCommand.Parameters.AddWithValue("@tax_id", RicavaIDtax("IVA " & ComboBox1.Text & "%", mySqlConnLiveShop))
                mySqlCommand.Parameters.AddWithValue("@categoria", ComboBoxCategoriaID1.Text)
                mySqlCommand.Parameters.AddWithValue("@product_multibc", TextBoxIdentificativo.Text)
                mySqlDataAdapter = mySqlCommand.ExecuteScalar

                Dim commandSELECTPRODID As MySql.Data.MySqlClient.MySqlCommand
                Dim strSELECTPRODID As String
                ' The insert must run before this query, since the new product_id is found by its
                ' code and multibc pair.
                strSELECTPRODID = "SELECT product_id FROM " & TextBoxIkaShopTab.Text & "hikashop_product WHERE product_code=@product_code AND product_multibc=@product_multibc"
                commandSELECTPRODID = New MySql.Data.MySqlClient.MySqlCommand(strSELECTPRODID, mySqlConnLiveShop)
                commandSELECTPRODID.Parameters.AddWithValue("@product_code", TextBox1.Text)
                commandSELECTPRODID.Parameters.AddWithValue("@product_multibc", TextBoxIdentificativo.Text)
                Dim ReadCommandSELECTPRODID As MySql.Data.MySqlClient.MySqlDataReader = commandSELECTPRODID.ExecuteReader()
                ReadCommandSELECTPRODID.Read()
                Dim lastidprodotto As Integer = ReadCommandSELECTPRODID(0)
                ReadCommandSELECTPRODID.Close()

                Dim mySqlCommandCATPROD As MySql.Data.MySqlClient.MySqlCommand
                Dim mySqlDataAdapterCATPROD As MySql.Data.MySqlClient.MySqlDataAdapter
                Dim strSQLCATPROD As String
                ' The category link can only be written once the product row exists, because it
                ' needs product_id.
                strSQLCATPROD = "INSERT INTO " & TextBoxIkaShopTab.Text & "hikashop_product_category (category_id,product_id) VALUES (@categoria," & lastidprodotto & ")"
                mySqlCommandCATPROD = New MySql.Data.MySqlClient.MySqlCommand(strSQLCATPROD, mySqlConnLiveShop)
                mySqlCommandCATPROD.Parameters.AddWithValue("@categoria", ComboBoxCategoriaID1.Text)
                mySqlDataAdapterCATPROD = mySqlCommandCATPROD.ExecuteScalar

                Dim mySqlCommandPrezzo As MySql.Data.MySqlClient.MySqlCommand
                Dim mySqlDataAdapterPrezzo As MySql.Data.MySqlClient.MySqlDataAdapter
                Dim strSQLPrezzo As String
                ' The price row is created with currency id 1 and the same net price as
                ' product_sort_price.
                strSQLPrezzo = "INSERT INTO " & TextBoxIkaShopTab.Text & "hikashop_price (price_currency_id,price_product_id,price_value) VALUES (1," & lastidprodotto & ",@prezzo)"
                mySqlCommandPrezzo = New MySql.Data.MySqlClient.MySqlCommand(strSQLPrezzo, mySqlConnLiveShop)
                mySqlCommandPrezzo.Parameters.AddWithValue("@prezzo", Scorpora(NumericUpDown3.Value, ComboBox1.Text).ToString.Replace(",", "."))
                mySqlDataAdapterPrezzo = mySqlCommandPrezzo.ExecuteScalar


                MsgBox("Prodotto Caricato.", MsgBoxStyle.Information)

        End Select

        Finally
        ' Closes the shop connection on every path.
        If mySqlConnLiveShop.State = ConnectionState.Open Then mySqlConnLiveShop.Close()
        mySqlConnLiveShop.Dispose()
        End Try


    End Sub

    ''' <summary>
    ''' Reads the Table20 row whose ID is the argument and returns its column 1 as an Integer. It
    ''' opens objConnection if closed and leaves it open for the caller. If no row has that ID,
    ''' reading column 1 fails.
    ''' </summary>
    Function RicavaIDmerce(ByVal IDtab20)
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim oCmd As OleDbCommand
        Dim oDR As OleDbDataReader
        Dim strSQL As String
        Dim elementotrovato As Integer
        ' The ID is concatenated into the SQL, so the argument must be a plain number.
        strSQL = "SELECT * FROM Table20 WHERE ID=" & IDtab20
        oCmd = New OleDbCommand(strSQL, objConnection)
        oDR = oCmd.ExecuteReader()
        oDR.Read()
        ' Column 1 is converted to Integer on assignment, so a non-numeric value there raises an
        ' error.
        elementotrovato = oDR(1)
        oDR.Close()
        RicavaIDmerce = elementotrovato
    End Function


    ''' <summary>
    ''' Moves NumericUpDown1 units of the selected item from the warehouse in ComboBoxIDMag to the
    ''' one in TextBoxIDmagazzino, creating the destination row when absent.
    ''' </summary>
    Private Sub SPOSTANUOVAinecommerce()

        ' Cell 0 holds the Table20 ID; Int truncates it, and RicavaIDmerce maps it to the CODICE
        ' value used in every query below.
        Dim pippo As Object = RicavaIDmerce(Int(DataGridViewMagazzino.CurrentRow.Cells(0).Value.ToString))
        ' Cell 1 is the quantity shown in the grid and is the basis for the new source quantity.
        Dim pluto As Double = DataGridViewMagazzino.CurrentRow.Cells(1).Value


        'prima controllo in tab20 se ci sono articoli e se ci sono variano aggioro altrimenti scrivo nuova riga in tab20
        'ora controllo in tab20 se ci sono le quantità per il magazzino selezionato se presente sommo se non presente scrivo

        'aggiorno l'ultima merce presente
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim strSQL As String
        ' The source quantity is set from the grid value, not from the database: 10 in the grid
        ' minus 3 to move writes 7. Invariant culture keeps 7.5 as "7.5". This update runs outside
        ' the Try, and nothing below reverses it.
        strSQL = "UPDATE Table20 SET CampoN1=" & (pluto - NumericUpDown1.Value * 1).ToString(System.Globalization.CultureInfo.InvariantCulture) & ""
        strSQL = strSQL & " WHERE CODICE=? AND CampoN2=?"
        Dim mySqlCommand As OleDbCommand
        Dim mySqlDataAdapter As OleDbDataAdapter
        mySqlCommand = New OleDbCommand(strSQL, objConnection)
        mySqlCommand.Parameters.AddWithValue("@CODICE", pippo.ToString)
        mySqlCommand.Parameters.AddWithValue("@CampoN2", ComboBoxIDMag.Text)
        mySqlDataAdapter = mySqlCommand.ExecuteScalar

        Dim strSQL1 As String
        ' Reads the already updated source row, whose fields are copied into the destination row
        ' below.
        strSQL1 = "SELECT * FROM Table20 WHERE CampoN2=? AND CODICE=?"
        Dim oCmd As OleDbCommand
        Dim oDR As OleDbDataReader
        oCmd = New OleDbCommand(strSQL1, objConnection)
        oCmd.Parameters.AddWithValue("@CampoN2", ComboBoxIDMag.Text)
        oCmd.Parameters.AddWithValue("@CODICE", pippo.ToString)
        oDR = oCmd.ExecuteReader()
        Try
        oDR.Read()
        Dim strSQL2 As String
        strSQL2 = "SELECT Count(*) FROM Table20 WHERE CampoN2=? AND CODICE=?"
        Dim oCmd2 As OleDbCommand
        Dim oDR2 As OleDbDataReader
        oCmd2 = New OleDbCommand(strSQL2, objConnection)
        ' The count uses the destination warehouse, so the branch depends on whether that
        ' warehouse already holds this code.
        oCmd2.Parameters.AddWithValue("@CampoN2", TextBoxIDmagazzino.Text)
        oCmd2.Parameters.AddWithValue("@CODICE", pippo.ToString)
        oDR2 = oCmd2.ExecuteReader()
        oDR2.Read()
        Dim righepresenti As Integer = oDR2(0)
        oDR2.Close()

        Select Case righepresenti
            Case Is > 0
                'qua facendo una lettura al database vedo la quantità' esistente che potrei modificare in qualche secondo in caso
                Dim strSQL3 As String
                strSQL3 = "SELECT * FROM Table20 WHERE CampoN2=? AND CODICE=?"
                Dim oCmd3 As OleDbCommand
                Dim oDR3 As OleDbDataReader
                oCmd3 = New OleDbCommand(strSQL3, objConnection)
                oCmd3.Parameters.AddWithValue("@CampoN2", TextBoxIDmagazzino.Text)
                oCmd3.Parameters.AddWithValue("@CODICE", pippo.ToString)
                ' The destination row is read only for its current quantity in column 25.
                oDR3 = oCmd3.ExecuteReader()
                oDR3.Read()

                Dim strSQL4 As String
                strSQL4 = "UPDATE Table20 SET CODICE=?,"
                strSQL4 = strSQL4 & "CampoA1=?,CampoA2=?,"
                strSQL4 = strSQL4 & "CampoA3=?,CampoA4=?,"
                strSQL4 = strSQL4 & "CampoA5=?,CampoA6=?,"
                strSQL4 = strSQL4 & "CampoA7=?,CampoA8=?,"
                strSQL4 = strSQL4 & "CampoA9=?,CampoA10=?,"
                strSQL4 = strSQL4 & "CampoA11=?,"
                strSQL4 = strSQL4 & "CampoV1=?,CampoV2=?,"
                strSQL4 = strSQL4 & "Note1=?,Note2=?,Note3=?,Note4=?,CampoN1=?,CampoN2=?,MultiBC=?"
                strSQL4 = strSQL4 & " WHERE CODICE=? AND CampoN2=?"
                Dim mySqlCommand4 As OleDbCommand
                Dim mySqlDataAdapter4 As OleDbDataAdapter
                mySqlCommand4 = New OleDbCommand(strSQL4, objConnection)
                ' OleDb matches parameters by position, so these 18 source columns fill CODICE,
                ' CampoA1 to CampoA11, CampoV1, CampoV2 and Note1 to Note4 in that order.
                For Each indiceCampo As Integer In New Integer() {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 22, 23, 35, 36, 37, 38}
                    mySqlCommand4.Parameters.AddWithValue("@campo" & indiceCampo, oDR(indiceCampo).ToString)
                Next
                ' The destination gets the moved amount plus its existing stock: 3 moved onto 4
                ' gives 7.
                mySqlCommand4.Parameters.AddWithValue("@CampoN1", ((NumericUpDown1.Value * 1 + oDR3(25)) * 1).ToString)
                mySqlCommand4.Parameters.AddWithValue("@CampoN2", TextBoxIDmagazzino.Text)
                ' MultiBC is copied from column 46 of the source row.
                mySqlCommand4.Parameters.AddWithValue("@MultiBC", oDR(46).ToString)
                mySqlCommand4.Parameters.AddWithValue("@CODICE", pippo.ToString)
                ' The names are ignored by OleDb; these last two values fill the WHERE
                ' placeholders, after the 21 SET values.
                mySqlCommand4.Parameters.AddWithValue("@CampoN2Where", TextBoxIDmagazzino.Text)
                mySqlDataAdapter4 = mySqlCommand4.ExecuteScalar
                oDR3.Close()
            Case Else
                ' No destination row yet, so a new one is built from the source row's columns in
                ' the same positional order as the update.
                Dim strSQL4 As String
                strSQL4 = "INSERT INTO Table20 (CODICE,CampoA1,CampoA2,CampoA3,CampoA4,CampoA5,CampoA6,"
                strSQL4 = strSQL4 & "CampoA7,CampoA8,CampoA9,CampoA10,CampoA11,"
                strSQL4 = strSQL4 & "CampoV1,CampoV2,"
                strSQL4 = strSQL4 & "Note1,Note2,Note3,Note4,CampoN1,CampoN2,"
                strSQL4 = strSQL4 & "MultiBC) VALUES (?,?,?,?,?,?,?,?,?,?,?,?,"
                strSQL4 = strSQL4 & "?,?,"
                strSQL4 = strSQL4 & "?,?,?,?,?,?,"
                strSQL4 = strSQL4 & "?)"
                Dim mySqlCommand4 As OleDbCommand
                Dim mySqlDataAdapter4 As OleDbDataAdapter
                mySqlCommand4 = New OleDbCommand(strSQL4, objConnection)
                For Each indiceCampo As Integer In New Integer() {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 22, 23, 35, 36, 37, 38}
                    mySqlCommand4.Parameters.AddWithValue("@campo" & indiceCampo, oDR(indiceCampo).ToString)
                Next
                ' A new destination row holds only the moved quantity.
                mySqlCommand4.Parameters.AddWithValue("@CampoN1", (NumericUpDown1.Value * 1 * 1).ToString)
                mySqlCommand4.Parameters.AddWithValue("@CampoN2", TextBoxIDmagazzino.Text)
                mySqlCommand4.Parameters.AddWithValue("@MultiBC", oDR(46).ToString)
                mySqlDataAdapter4 = mySqlCommand4.ExecuteScalar
        End Select

        Finally
        ' oDR2 and oDR3 are closed earlier in their branch; the source reader and the connection
        ' opened by the steps above are closed here.
        oDR.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End Try


        ' Runs only when the block above finished without an exception, after objConnection has
        ' been closed.
        SpostaLaMerce()

    End Sub

End Class
