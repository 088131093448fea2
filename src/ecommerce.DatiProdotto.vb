' Looks up product data for the form from two stores: a local OLE DB database through the shared
' objConnection, and a remote MySQL database whose connection string is built from the host, name,
' user and password text boxes, with table names prefixed by TextBoxIkaShopTab.Text. Each lookup
' opens its connection, runs one to three chained queries in which a value read from one row keys
' the next, and on the normal path closes the connection before returning. Selecting a row in
' DataGridViewOnline copies its cells into the edit controls, fetches the VAT through
' RicavaIvaOnlineDaID and loads the product's image list. AggiornaTutto clears the edit controls
' and then calls NUOVORIEMPI and CaricaMagazzinoOnLine.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Partial Public Class ecommerce
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reset to its InitialImage whenever a new online row is selected or the image lookup fails.
    ''' </summary>
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' NumericUpDown5 and NumericUpDown4 receive cells 6 and 7 of the selected online row, assigned
    ''' through Text rather than Value.
    ''' </summary>
    Friend WithEvents NumericUpDown5 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' ComboBox3 receives cell 8 of the selected row, while ComboBox4 receives the VAT percentage
    ''' computed by RicavaIvaOnlineDaID, not a grid cell.
    ''' </summary>
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Receives cell 9 of the selected row, the same value that goes into
    ''' TextBoxIdentificativoOnLine.
    ''' </summary>
    Friend WithEvents TextBoxIdent1 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Builds a multi-line text for the Merce row matching both barcode and MultiBC: column 12
    ''' gives the Tipologia, whose TipologieMerce row supplies labels in columns 2 to 5, each paired
    ''' with item columns 5, 6, 10 and 11 as a "label : value" line ending in CRLF.
    ''' </summary>
    Function RicavaDescrizioneDaMerce(ByVal barcode, ByVal Identificativo)
        Dim objCommand1 As OleDbCommand
        Dim objCommand2 As OleDbCommand
        Dim Descrizione As String = ""
        Dim rs1 As OleDbDataReader
        Dim rs2 As OleDbDataReader
        Dim strSQL As Object
        Dim Tipologia As String = ""

        ' The shared connection is opened only when closed, and is closed again at the end if
        ' open, so the caller finds it closed afterwards even if it was open before.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' OLE DB binds ? placeholders by position, so the parameters must be added in this order;
        ' the @ names are only labels.
        strSQL = "SELECT * FROM Merce WHERE CODBAR=? AND MultiBC=?"
        objCommand1 = New OleDbCommand(strSQL, objConnection)
        objCommand1.Parameters.AddWithValue("@CODBAR", Convert.ToString(barcode))
        objCommand1.Parameters.AddWithValue("@MultiBC", Convert.ToString(Identificativo))
        rs1 = objCommand1.ExecuteReader
        ' A row must match both barcode and MultiBC; with no match, the reader and the connection
        ' are closed and an exception is thrown.
        If Not rs1.Read() Then
            rs1.Close()
            objConnection.Close()
            Throw New InvalidOperationException("No data exists for the row/column.")
        End If
        ' rs1 stays open because its columns 5, 6, 10, 11 and 20 to 22 are read only after the
        ' second query has run.
        Tipologia = rs1(12)

        strSQL = "SELECT * FROM TipologieMerce " & _
                " WHERE " & _
                "Tipologia=?"

        objCommand2 = New OleDbCommand(strSQL, objConnection)
        objCommand2.Parameters.AddWithValue("@Tipologia", Tipologia)
        rs2 = objCommand2.ExecuteReader
        ' Only the first TipologieMerce row with this Tipologia supplies the labels.
        rs2.Read()


        ' For example, label "Colore" in TipologieMerce column 2 and "Rosso" in item column 5 give
        ' the line "Colore : Rosso".
        Descrizione = Descrizione & rs2(2) & " : " & rs1(5) & vbCrLf
        Descrizione = Descrizione & rs2(3) & " : " & rs1(6) & vbCrLf
        Descrizione = Descrizione & rs2(4) & " : " & rs1(10) & vbCrLf
        Descrizione = Descrizione & rs2(5) & " : " & rs1(11) & vbCrLf
        ' Extra lines appear only when the main form's title contains "Ottica": "LAC" adds column
        ' 20 as Sfera and 21 as Durata, "LENTE" adds column 20 as Sfera and 22 as Tipo; any other
        ' type keeps the four lines.
        If My.Forms.Principale.Text.Contains("Ottica") = True Then
            If Tipologia = "LAC" Then
                Descrizione = Descrizione & "Sfera : " & rs1(20) & vbCrLf
                Descrizione = Descrizione & "Durata : " & rs1(21) & vbCrLf
            End If
            If Tipologia = "LENTE" Then
                Descrizione = Descrizione & "Sfera : " & rs1(20) & vbCrLf
                Descrizione = Descrizione & "Tipo : " & rs1(22) & vbCrLf
            End If
        End If


        ' Readers are closed before the connection, the inner lookup first.
        rs2.Close()
        rs1.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Return Descrizione

    End Function


    ''' <summary>
    ''' Two-step lookup: the Table20 row matching CampoA1 and MultiBC gives CODICE, which is used as
    ''' the Merce key into Materiale to read IVAConsigliata, returned as an Integer.
    ''' </summary>
    Function RicavaIvaMateriale(ByVal barcode, ByVal Identificativo)
        Dim objCommand As OleDbCommand
        Dim rs As OleDbDataReader
        Dim strSQL As Object
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        strSQL = "SELECT CODICE FROM Table20 WHERE CampoA1=? AND MultiBC=?"

        objCommand = New OleDbCommand(strSQL, objConnection)
        objCommand.Parameters.AddWithValue("@CampoA1", Convert.ToString(barcode))
        objCommand.Parameters.AddWithValue("@MultiBC", Convert.ToString(Identificativo))
        rs = objCommand.ExecuteReader
        rs.Read()

        ' CODICE is converted to Integer and written into the next query as a number, so 42 gives
        ' "Merce=42".
        Dim idmerce As Integer
        idmerce = rs(0)
        rs.Close()

        strSQL = "SELECT IVAConsigliata FROM Materiale " & _
        " WHERE " & _
        "Merce=" & idmerce

        objCommand = New OleDbCommand(strSQL, objConnection)
        rs = objCommand.ExecuteReader
        rs.Read()

        ' iva starts at 0 and the empty Catch keeps it, so a missing Materiale row or a null
        ' IVAConsigliata (DBNull cannot convert to Integer) returns 0.
        Dim iva As Integer = 0

        Try
            iva = rs(0)
        Catch ex As Exception

        End Try

        rs.Close()


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


        Return iva

    End Function

    ''' <summary>
    ''' Returns column 3 of the first product row whose product_code equals codbar, as a String; it
    ''' runs the same query as RicavaDescrizione but has no separate branch for a missing row.
    ''' </summary>
    Function RicavaDescrizione2(ByVal codbar)
        Dim objCommandMy As MySqlCommand
        Dim myreader As MySqlDataReader
        Dim mysqlconn As MySqlConnection
        Dim idCategoria As String
        ' A new MySQL connection is built from the text boxes on every call, with a 5-second
        ' connect timeout, so these functions share no open MySQL connection.
        mysqlconn = New MySqlConnection("Data Source=" & TextBoxDBHost.Text & ";Database=" & TextBoxDBName.Text & ";User=" & TextBoxDBUser.Text & ";Password=" & TextBoxDBPass.Text & ";Connect Timeout=5;")
        If mysqlconn.State = ConnectionState.Closed Then
            mysqlconn.Open()
        End If
        ' The prefix text is prepended to the fixed table name, so a prefix "shop_" selects the
        ' table named with "shop_" in front.
        Dim strSQL As Object = "SELECT * FROM " & TextBoxIkaShopTab.Text & "hikashop_product WHERE product_code=@codbar"

        objCommandMy = New MySql.Data.MySqlClient.MySqlCommand(strSQL, mysqlconn)
        objCommandMy.Parameters.AddWithValue("@codbar", codbar.ToString)
        myreader = objCommandMy.ExecuteReader
        myreader.Read()
        idCategoria = myreader(3)
        myreader.Close()

        If mysqlconn.State = ConnectionState.Open Then
            mysqlconn.Close()
        End If


        Return idCategoria


    End Function


    ''' <summary>
    ''' Returns column 3 of the matching product row; with no match it closes the reader and the
    ''' connection, then throws InvalidOperationException for the caller to handle.
    ''' </summary>
    Function RicavaDescrizione(ByVal codbar)
        Dim objCommandMy As MySqlCommand
        Dim myreader As MySqlDataReader
        Dim mysqlconn As MySqlConnection
        Dim idCategoria As String
        mysqlconn = New MySqlConnection("Data Source=" & TextBoxDBHost.Text & ";Database=" & TextBoxDBName.Text & ";User=" & TextBoxDBUser.Text & ";Password=" & TextBoxDBPass.Text & ";Connect Timeout=5;")
        If mysqlconn.State = ConnectionState.Closed Then
            mysqlconn.Open()
        End If
        Dim strSQL As Object = "SELECT * FROM " & TextBoxIkaShopTab.Text & "hikashop_product WHERE product_code=@codbar"

        objCommandMy = New MySql.Data.MySqlClient.MySqlCommand(strSQL, mysqlconn)
        objCommandMy.Parameters.AddWithValue("@codbar", codbar.ToString)
        myreader = objCommandMy.ExecuteReader
        If Not myreader.Read() Then
            myreader.Close()
            mysqlconn.Close()
            Throw New InvalidOperationException("No data exists for the row/column.")
        End If
        idCategoria = myreader(3)
        myreader.Close()

        If mysqlconn.State = ConnectionState.Open Then
            mysqlconn.Close()
        End If


        Return idCategoria


    End Function

    ''' <summary>
    ''' Follows three links: product row column 0 (the product id), then the first category link for
    ''' that product (column 1, the category id), then that category's column 3 (its name).
    ''' </summary>
    Function RicavaCategoria(ByVal codbar)
        Dim NomeCategoria As String
        Dim objCommandMy As MySqlCommand
        Dim objCommandMy2 As MySqlCommand
        Dim objCommandMy3 As MySqlCommand
        Dim myreader As MySqlDataReader
        Dim myreader2 As MySqlDataReader
        Dim myreader3 As MySqlDataReader
        Dim mysqlconn As MySqlConnection
        Dim idCategoria As String
        Dim idProdotto As String
        mysqlconn = New MySqlConnection("Data Source=" & TextBoxDBHost.Text & ";Database=" & TextBoxDBName.Text & ";User=" & TextBoxDBUser.Text & ";Password=" & TextBoxDBPass.Text & ";Connect Timeout=5;")
        If mysqlconn.State = ConnectionState.Closed Then
            mysqlconn.Open()
        End If
        Dim strSQL As Object = "SELECT * FROM " & TextBoxIkaShopTab.Text & "hikashop_product WHERE product_code=@codbar"

        objCommandMy = New MySql.Data.MySqlClient.MySqlCommand(strSQL, mysqlconn)
        objCommandMy.Parameters.AddWithValue("@codbar", codbar.ToString)
        myreader = objCommandMy.ExecuteReader
        myreader.Read()
        idProdotto = myreader(0)
        myreader.Close()

        ' The ids read from earlier rows are written directly into the query text, not passed as
        ' parameters.
        strSQL = "SELECT * FROM " & TextBoxIkaShopTab.Text & "hikashop_product_category WHERE product_id=" & idProdotto & ""

        objCommandMy2 = New MySql.Data.MySqlClient.MySqlCommand(strSQL, mysqlconn)
        myreader2 = objCommandMy2.ExecuteReader
        myreader2.Read()
        idCategoria = myreader2(1)
        myreader2.Close()

        strSQL = "SELECT * FROM " & TextBoxIkaShopTab.Text & "hikashop_category WHERE category_id=" & idCategoria & ""

        objCommandMy3 = New MySql.Data.MySqlClient.MySqlCommand(strSQL, mysqlconn)
        myreader3 = objCommandMy3.ExecuteReader
        myreader3.Read()
        NomeCategoria = myreader3(3)
        myreader3.Close()

        If mysqlconn.State = ConnectionState.Open Then
            mysqlconn.Close()
        End If


        ' A product whose first category link points to the category named "Categorie" is reported
        ' as "Nessuna"; any other name is returned unchanged.
        If NomeCategoria = "Categorie" Then
            Return "Nessuna"
        Else
            Return NomeCategoria
        End If


    End Function

    ''' <summary>
    ''' Returns True when at least one product row has this product_code; when
    ''' PictureBoxCollegamento's back color is Red it returns False without opening a connection.
    ''' </summary>
    Function PresenzaOnline(ByVal codbar)
        If PictureBoxCollegamento.BackColor = Color.Red Then
            Return False
        End If
        Dim objCommandMy As MySqlCommand
        Dim myreader As MySqlDataReader
        Dim mysqlconn As MySqlConnection
        Dim idCategoria As Integer
        mysqlconn = New MySqlConnection("Data Source=" & TextBoxDBHost.Text & ";Database=" & TextBoxDBName.Text & ";User=" & TextBoxDBUser.Text & ";Password=" & TextBoxDBPass.Text & ";Connect Timeout=5;")
        If mysqlconn.State = ConnectionState.Closed Then
            mysqlconn.Open()
        End If
        Dim strSQL As Object = "SELECT count(*) FROM " & TextBoxIkaShopTab.Text & "hikashop_product WHERE product_code=@codbar"

        objCommandMy = New MySql.Data.MySqlClient.MySqlCommand(strSQL, mysqlconn)
        objCommandMy.Parameters.AddWithValue("@codbar", codbar.ToString)
        myreader = objCommandMy.ExecuteReader
        myreader.Read()
        ' count(*) always yields exactly one row, so Read succeeds even with no match: a count of
        ' 0 gives False, a count of 2 gives True.
        idCategoria = myreader(0)
        myreader.Close()

        If mysqlconn.State = ConnectionState.Open Then
            mysqlconn.Close()
        End If

        If idCategoria > 0 Then
            Return True
        Else
            Return False
        End If

    End Function


    Private Sub DataGridViewOnline_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewOnline.CellContentClick
    End Sub

    ''' <summary>
    ''' Exits at once while Label16 reads exactly "Q.tà : ", the text AggiornaTutto sets; otherwise
    ''' it fills the edit controls from the current row and reloads that product's images.
    ''' </summary>
    Private Sub DataGridViewOnline_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridViewOnline.SelectionChanged
        If Label16.Text = "Q.tà : " Then
            Exit Sub
        End If


        TextBox2.Text = DataGridViewOnline.Rows(DataGridViewOnline.CurrentRow.Index).Cells(2).Value
        TextBoxIdentificativoOnLine.Text = DataGridViewOnline.Rows(DataGridViewOnline.CurrentRow.Index).Cells(9).Value
        ' Value is zeroed before Maximum changes, then raised to the new Maximum, so it never sits
        ' outside the range and ends showing the full quantity from cell 1.
        NumericUpDown2.Value = 0


        ' A quantity of -1 in cell 1 is treated as zero: cell 1 = 5 gives Maximum 5 and Value 5,
        ' while -1 gives Maximum 0 and Value 0.
        If DataGridViewOnline.Rows(DataGridViewOnline.CurrentRow.Index).Cells(1).Value = -1 Then
            NumericUpDown2.Maximum = 0
        Else
            NumericUpDown2.Maximum = DataGridViewOnline.Rows(DataGridViewOnline.CurrentRow.Index).Cells(1).Value
        End If
        NumericUpDown2.Value = NumericUpDown2.Maximum

        TextBox6.Text = DataGridViewOnline.Rows(DataGridViewOnline.CurrentRow.Index).Cells(2).Value
        TextBox4.Text = DataGridViewOnline.Rows(DataGridViewOnline.CurrentRow.Index).Cells(3).Value
        TextBox5.Text = DataGridViewOnline.Rows(DataGridViewOnline.CurrentRow.Index).Cells(4).Value
        TextBoxIdent1.Text = DataGridViewOnline.Rows(DataGridViewOnline.CurrentRow.Index).Cells(9).Value
        ' The VAT comes from a separate MySQL lookup keyed by the product id in cell 0, so each
        ' selection opens a connection before the image query opens another.
        ComboBox4.Text = RicavaIvaOnlineDaID(DataGridViewOnline.Rows(DataGridViewOnline.CurrentRow.Index).Cells(0).Value)
        ComboBox3.Text = DataGridViewOnline.Rows(DataGridViewOnline.CurrentRow.Index).Cells(8).Value
        ComboBoxCategoriaNome2.Text = DataGridViewOnline.Rows(DataGridViewOnline.CurrentRow.Index).Cells(5).Value

        NumericUpDown5.Text = DataGridViewOnline.Rows(DataGridViewOnline.CurrentRow.Index).Cells(6).Value
        NumericUpDown4.Text = DataGridViewOnline.Rows(DataGridViewOnline.CurrentRow.Index).Cells(7).Value


        'per immagine

        ComboBoxNomeImmagine.Text = ""
        ' The image lists and picture are cleared before querying, so a failed lookup shows
        ' nothing left over from the previously selected product.
        ComboBoxIDImmagine.Text = ""
        ComboBoxUrlImmagine.Text = ""

        ComboBoxNomeImmagine.Items.Clear()
        ComboBoxIDImmagine.Items.Clear()
        ComboBoxUrlImmagine.Items.Clear()

        PictureBox1.Image = PictureBox1.InitialImage

        Dim objCommandMy As MySqlCommand
        Dim objCommandMy2 As MySqlCommand
        Dim myreader As MySqlDataReader
        Dim myreader2 As MySqlDataReader
        Dim mysqlconn As MySqlConnection
        Dim numriga As Integer

        ' Any failure while connecting or reading images is caught: the picture stays at its
        ' initial image and the confirmation message is not shown.
        Try

            mysqlconn = New MySqlConnection("Data Source=" & TextBoxDBHost.Text & ";Database=" & TextBoxDBName.Text & ";User=" & TextBoxDBUser.Text & ";Password=" & TextBoxDBPass.Text & ";Connect Timeout=5;")
            If mysqlconn.State = ConnectionState.Closed Then
                mysqlconn.Open()
            End If

            ' Set to 0 before the count, so the label reads 0 when a failure happens after
            ' connecting.
            Label25.Text = "Numero di Immagini : 0"

            Dim strSQL As Object = "SELECT count(*) FROM " & TextBoxIkaShopTab.Text & "hikashop_file WHERE file_ref_id=@idprodotto AND file_type='product'"

            objCommandMy = New MySql.Data.MySqlClient.MySqlCommand(strSQL, mysqlconn)
            objCommandMy.Parameters.AddWithValue("@idprodotto", DataGridViewOnline.Rows(DataGridViewOnline.CurrentRow.Index).Cells(0).Value)
            myreader = objCommandMy.ExecuteReader
            myreader.Read()
            numriga = myreader(0)
            myreader.Close()

            Label25.Text = "Numero di Immagini : " & numriga

            If numriga > 0 Then

                ' The three combo boxes are filled in step, so index i refers to the same file in
                ' each: name from column 1, id from column 0, and URL made of
                ' TextBoxWebClient.Text, the fixed upload path and column 3.
                strSQL = "SELECT * FROM " & TextBoxIkaShopTab.Text & "hikashop_file WHERE file_ref_id=@idprodotto AND file_type='product' ORDER BY file_name"

                objCommandMy2 = New MySql.Data.MySqlClient.MySqlCommand(strSQL, mysqlconn)
                objCommandMy2.Parameters.AddWithValue("@idprodotto", DataGridViewOnline.Rows(DataGridViewOnline.CurrentRow.Index).Cells(0).Value)
                myreader2 = objCommandMy2.ExecuteReader

                ' The loop runs as many times as the earlier count, reading the file rows sorted
                ' by file_name.
                For iii As Integer = 0 To (numriga - 1)

                    myreader2.Read()

                    'CARICA NOME IMMAGINE
                    ComboBoxNomeImmagine.Items.Add(myreader2(1))
                    'CARICA ID Immagine 
                    ComboBoxIDImmagine.Items.Add(myreader2(0))

                    'CARICA  URL IMMAGINE
                    ComboBoxUrlImmagine.Items.Add(TextBoxWebClient.Text & "/images/com_hikashop/upload/" & myreader2(3))

                Next
                myreader2.Close()


                ComboBoxNomeImmagine.SelectedIndex = ComboBoxNomeImmagine.SelectionStart

            End If

            If mysqlconn.State = ConnectionState.Open Then
                mysqlconn.Close()
            End If

            ' Style 64 shows the information icon; the message appears only after the whole image
            ' load succeeds.
            MsgBox("Prodotto selezionato", 64)
        Catch ex As Exception
            PictureBox1.Image = PictureBox1.InitialImage
        End Try

    End Sub


    ''' <summary>
    ''' Column 12 of the product row holds a category id whose name carries the VAT; 0 means none,
    ''' so the connection is closed and 0 returned before the category query.
    ''' </summary>
    Function RicavaIvaOnlineDaID(ByVal IDprodotto)
        Dim objCommandMy As MySqlCommand
        Dim objCommandMy2 As MySqlCommand
        Dim myreader As MySqlDataReader
        Dim myreader2 As MySqlDataReader
        Dim mysqlconn As MySqlConnection
        Dim CodiceIva As Integer
        Dim IvaPercentuale As String
        mysqlconn = New MySqlConnection("Data Source=" & TextBoxDBHost.Text & ";Database=" & TextBoxDBName.Text & ";User=" & TextBoxDBUser.Text & ";Password=" & TextBoxDBPass.Text & ";Connect Timeout=5;")
        If mysqlconn.State = ConnectionState.Closed Then
            mysqlconn.Open()
        End If
        Dim strSQL As Object = "SELECT * FROM " & TextBoxIkaShopTab.Text & "hikashop_product WHERE product_id=@idprodotto"

        objCommandMy = New MySql.Data.MySqlClient.MySqlCommand(strSQL, mysqlconn)
        objCommandMy.Parameters.AddWithValue("@idprodotto", IDprodotto)
        myreader = objCommandMy.ExecuteReader
        myreader.Read()
        CodiceIva = myreader(12)  'legge  il codice iva sul prodotto
        myreader.Close()

        If CodiceIva = 0 Then
            If mysqlconn.State = ConnectionState.Open Then
                mysqlconn.Close()
            End If
            Return 0
        End If

        ' Unlike the product query, the category id is compared as quoted text written directly
        ' into the query.
        strSQL = "SELECT * FROM " & TextBoxIkaShopTab.Text & "hikashop_category WHERE category_id='" & CodiceIva & "'"

        objCommandMy2 = New MySql.Data.MySqlClient.MySqlCommand(strSQL, mysqlconn)
        myreader2 = objCommandMy2.ExecuteReader
        myreader2.Read()
        ' The name is stripped of "IVA " and "%", so "IVA 22%" becomes "22".
        IvaPercentuale = myreader2(3).ToString.Replace("IVA ", "").Replace("%", "") 'legge la percentuale dell'Iva
        myreader2.Close()

        ' A result that is not numeric becomes 0; a numeric one is truncated with Int, so "10.5"
        ' becomes 10, and the value is returned as a String.
        If IsNumeric(IvaPercentuale) = False Then
            IvaPercentuale = 0
        Else
            IvaPercentuale = Int(IvaPercentuale)
        End If

        If mysqlconn.State = ConnectionState.Open Then
            mysqlconn.Close()
        End If


        Return IvaPercentuale
    End Function


    ''' <summary>
    ''' Returns column 19 of the product row with this product_id, the weight according to the
    ''' inline comment, as a String.
    ''' </summary>
    Function RicavaPesoOnlineDaID(ByVal IDprodotto)
        Dim objCommandMy As MySqlCommand
        Dim myreader As MySqlDataReader
        Dim mysqlconn As MySqlConnection
        mysqlconn = New MySqlConnection("Data Source=" & TextBoxDBHost.Text & ";Database=" & TextBoxDBName.Text & ";User=" & TextBoxDBUser.Text & ";Password=" & TextBoxDBPass.Text & ";Connect Timeout=5;")
        If mysqlconn.State = ConnectionState.Closed Then
            mysqlconn.Open()
        End If
        Dim strSQL As Object = "SELECT * FROM " & TextBoxIkaShopTab.Text & "hikashop_product WHERE product_id=@idprodotto"

        objCommandMy = New MySql.Data.MySqlClient.MySqlCommand(strSQL, mysqlconn)
        objCommandMy.Parameters.AddWithValue("@idprodotto", IDprodotto)
        myreader = objCommandMy.ExecuteReader
        myreader.Read()
        'PESO
        Dim peso As String
        peso = myreader(19) 'legge PESO
        myreader.Close()

        If mysqlconn.State = ConnectionState.Open Then
            mysqlconn.Close()
        End If

        Return peso
    End Function

    Private Sub AggiornaTutto()
        ' While Label16 holds this text, DataGridViewOnline_SelectionChanged exits at once, so
        ' reloading the grid below does not trigger per-row lookups and image queries.
        Label17.Text = "Q.tà : "
        Label16.Text = "Q.tà : "

        TextBox1.Text = ""
        TextBoxNomeProdotto.Text = ""
        TextBox3.Text = ""

        ' Each combo box's SelectedIndex is set from its own SelectionStart value.
        ComboBoxCategoriaNome1.SelectedIndex = ComboBoxCategoriaNome1.SelectionStart
        ComboBox1.SelectedIndex = ComboBox1.SelectionStart
        ComboBox2.SelectedIndex = ComboBox2.SelectionStart

        NumericUpDown1.Value = 0
        NumericUpDown3.Value = 0
        NumericUpDownKg.Value = 0

        TextBox2.Text = ""
        NumericUpDown2.Value = 0


        ' Data is reloaded only after every edit field has been reset, first through NUOVORIEMPI,
        ' then through CaricaMagazzinoOnLine.
        NUOVORIEMPI()
        CaricaMagazzinoOnLine()

    End Sub
End Class
