Imports System.IO
Imports System.Reflection

''' <summary>
''' Ordinazioni > e-commerce on the online shop's database: the stand-in stubs/ecommerce/shop.sql in
''' the database shop of the local MariaDB.
''' </summary>
Public Class EcommerceTest
    Implements IDisposable

    ' The 2.0 stock table and the warehouse 'ecommerce' these jobs add stay out of the next test.
    Public Sub Dispose() Implements IDisposable.Dispose
        NuoviDatabase()
    End Sub

    Private Const PENNA As String = "8001234567897"

    ' The shop's database made new: its tables dropped and stubs/ecommerce/shop.sql loaded again.
    Private Shared Sub NuovoNegozio()
        Using c As New MySql.Data.MySqlClient.MySqlConnection("Data Source=127.0.0.1;Database=shop;User=principale;Password=principale")
            c.Open()
            Dim tabelle As New List(Of String)
            Using k As New MySql.Data.MySqlClient.MySqlCommand("SELECT table_name FROM information_schema.tables WHERE table_schema=DATABASE()", c)
                Using r = k.ExecuteReader()
                    While r.Read()
                        tabelle.Add("`" & r.GetString(0) & "`")
                    End While
                End Using
            End Using
            If tabelle.Count > 0 Then
                Using k As New MySql.Data.MySqlClient.MySqlCommand("DROP TABLE " & String.Join(",", tabelle), c)
                    k.ExecuteNonQuery()
                End Using
            End If
            Using k As New MySql.Data.MySqlClient.MySqlCommand(File.ReadAllText(Path.Combine(Cartella, "shop.sql")), c)
                k.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ' The first value of a query on the shop's database.
    Private Shared Function Negozio(sql As String) As Object
        Using c As New MySql.Data.MySqlClient.MySqlConnection("Data Source=127.0.0.1;Database=shop;User=principale;Password=principale")
            c.Open()
            Using k As New MySql.Data.MySqlClient.MySqlCommand(sql, c)
                Dim v = k.ExecuteScalar()
                Return If(TypeOf v Is DBNull, Nothing, v)
            End Using
        End Using
    End Function

    ' A user's click on one of the form's picture buttons.
    Private Shared Sub Premi(p As PictureBox)
        GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(p, {EventArgs.Empty})
    End Sub

    ' Loads quantita pieces of a product through Prodotti > Carico Prodotti, as a user types them.
    Private Shared Sub Carica(codbar As String, descrizione As String, quantita As Integer)
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem21.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.CaricoMerce
               f.TextBox1.Text = codbar
               f.TextBox3.Text = descrizione
               f.TextBox4.Text = "1,50"
               f.TextBox9.Text = "3,00"
               f.ComboBox2.SelectedIndex = 0
               f.TextBox13.Text = CStr(quantita)
               f.Button1.PerformClick()
           End Sub)
    End Sub

    ' Opens Ordinazioni > e-commerce, types the shop's account and database and presses Collegati.
    Private Shared Sub Collegati()
        Ui(Sub() My.Forms.Principale.EcommerceToolStripMenuItem.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.ecommerce
               f.TextBoxUsername.Text = "negozio"
               f.TextBoxPassword.Text = "segreta"
               f.TextBoxDBHost.Text = "127.0.0.1"
               f.TextBoxDBName.Text = "shop"
               f.TextBoxDBUser.Text = "principale"
               f.TextBoxDBPass.Text = "principale"
               Premi(f.PictureBox3)
           End Sub)
    End Sub

    ' Fresh databases with the 2.0 stock table (Table19 '2.0'), the warehouse 'ecommerce', a supplier,
    ' 10 pens loaded from it, a new shop database, and the form logged in to the shop.
    Private Shared Sub Collegato()
        NuoviDatabase()
        Pronto()
        Esegui("INSERT INTO Table19 (CODICE) VALUES ('2.0')")
        Esegui("INSERT INTO Magazzino (Nome) VALUES ('ecommerce')")
        Esegui("INSERT INTO Fornitori (RagioneSociale,Cognome,Nome) VALUES ('Cartoleria Rossi','','')")
        Carica(PENNA, "Penna blu", 10)
        NuovoNegozio()
        Collegati()
        Messaggi()
    End Sub

    ' Picks row riga of the local grid and publishes quantita pieces at prezzo (VAT included).
    Private Shared Sub Pubblica(riga As Integer, quantita As Integer, prezzo As Decimal)
        Ui(Sub()
               Dim f = My.Forms.ecommerce
               f.DataGridViewMagazzino.CurrentCell = f.DataGridViewMagazzino.Rows(riga).Cells(1)
               f.NumericUpDown1.Value = quantita
               f.NumericUpDown3.Value = prezzo
               f.Button1.PerformClick()
           End Sub)
    End Sub

    ' Picks the online product with that code and takes quantita pieces back into the warehouse.
    Private Shared Sub Ritira(codice As String, quantita As Integer)
        Ui(Sub()
               Dim f = My.Forms.ecommerce
               Dim r = f.DataGridViewOnline.Rows.Cast(Of DataGridViewRow)().First(Function(x) CStr(x.Cells(2).Value) = codice)
               f.DataGridViewOnline.CurrentCell = r.Cells(1)
               f.NumericUpDown2.Value = quantita
               f.Button2.PerformClick()
           End Sub)
    End Sub

    Private Shared Function Giacenza(codbar As String, magazzino As String) As Object
        Return Valore("SELECT t.CampoN1 FROM Table20 t JOIN Merce g ON g.ID=t.CODICE JOIN Magazzino m ON m.ID=t.CampoN2 WHERE g.CODBAR='" & codbar & "' AND m.Nome='" & magazzino & "'")
    End Function

    Private Shared Function Movimento(codbar As String, tipologia As String) As String
        Return CStr(Valore("SELECT group_concat(m.Quantita || ' ' || a.Nome || '>' || b.Nome, '; ') FROM Movimenti m JOIN Merce g ON g.ID=m.Merce " &
                           "JOIN Magazzino a ON a.ID=m.Magazzino1 JOIN Magazzino b ON b.ID=m.Magazzino2 WHERE g.CODBAR='" & codbar & "' AND m.Tipologia='" & tipologia & "'"))
    End Function

    <Fact>
    Public Sub Ecommerce_PubblicaERitiraUnProdotto()
        Collegato()
        ' Collegati saved the account, made the supplier a producer and the goods type a category online.
        Assert.True(Ui(Function() My.Forms.ecommerce.PictureBoxCollegamento.BackColor = Drawing.Color.Green))
        Assert.Equal("negozio segreta", Valore("SELECT UserECOM || ' ' || PassECOM FROM AccountEcommerce"))
        Assert.Equal(1L, Negozio("SELECT count(*) FROM hikashop_category c JOIN hikashop_category b ON b.category_id=c.category_parent_id WHERE c.category_type='manufacturer' AND c.category_name='Cartoleria Rossi' AND b.category_name='Brands'"))
        Dim categoria = Negozio("SELECT category_id FROM hikashop_category WHERE category_type='product' AND category_name='Categoria'")

        Pubblica(0, 3, 3D)
        Assert.Contains("Prodotto Caricato.", Messaggi())
        Dim id = Negozio("SELECT product_id FROM hikashop_product WHERE product_code='" & PENNA & "' AND product_quantity=3 AND product_sort_price=2.459 AND product_tax_id=(SELECT category_id FROM hikashop_category WHERE category_name='IVA 22%')")
        Assert.NotNull(id)
        Assert.Equal(categoria, Negozio("SELECT category_id FROM hikashop_product_category WHERE product_id=" & id))
        Assert.Equal(2.459D, CDec(Negozio("SELECT price_value FROM hikashop_price WHERE price_product_id=" & id)))
        Assert.Equal(7.0, Giacenza(PENNA, "Magazzino"))
        Assert.Equal(3.0, Giacenza(PENNA, "ecommerce"))
        Assert.Equal("3.0 Magazzino>ecommerce", Movimento(PENNA, "SPOSTAMENTO"))

        Ritira(PENNA, 1)
        Assert.Contains("Quantità rimossa.", Messaggi())
        Assert.Equal(2, Negozio("SELECT product_quantity FROM hikashop_product WHERE product_id=" & id))
        Assert.Equal(8.0, Giacenza(PENNA, "Magazzino"))
        Assert.Equal(2.0, Giacenza(PENNA, "ecommerce"))
        Assert.Equal("3.0 Magazzino>ecommerce; 1.0 ecommerce>Magazzino", Movimento(PENNA, "SPOSTAMENTO"))
        ' Opened again, the form shows the saved account.
        Ui(Sub() My.Forms.Principale.EcommerceToolStripMenuItem.PerformClick())
        Assert.Equal("negozio", Ui(Function() My.Forms.ecommerce.TextBoxUsername.Text))
    End Sub

    <Fact>
    Public Sub Ecommerce_ModificaDatiOnline()
        Collegato()
        Pubblica(0, 3, 3D)
        Ui(Sub()
               Dim f = My.Forms.ecommerce
               f.DataGridViewOnline.CurrentCell = f.DataGridViewOnline.Rows(0).Cells(1)
               f.TextBox4.Text = "Penna a sfera"
               f.TextBox5.Text = "Inchiostro blu"
               f.ComboBox4.Text = "10"
               f.NumericUpDown5.Value = 2.2D
               f.NumericUpDown4.Value = 0.05D
               f.Button4.PerformClick()
           End Sub)
        Assert.Contains("Modifiche salvate.", Messaggi())
        Assert.Equal("Penna a sfera|Inchiostro blu|3|IVA 10%|0.050|2.00000",
                     Negozio("SELECT concat_ws('|',product_name,product_description,product_quantity,c.category_name,product_weight,product_sort_price) FROM hikashop_product p JOIN hikashop_category c ON c.category_id=p.product_tax_id"))
        Assert.Equal(2D, CDec(Negozio("SELECT price_value FROM hikashop_price")))
        ' The grid shows the new data, the price with its VAT again.
        Assert.Equal("Penna a sfera 2,20", Ui(Function() My.Forms.ecommerce.DataGridViewOnline.Rows(0).Cells(3).Value & " " & My.Forms.ecommerce.DataGridViewOnline.Rows(0).Cells(6).Value))
    End Sub

    <Fact>
    Public Sub Ecommerce_AggiungiCategoria()
        Collegato()
        Ui(Sub()
               Dim f = My.Forms.ecommerce
               f.TextBox7.Text = "Cancelleria"
               f.TextBox8.Text = "Penne e quaderni"
               f.Button7.PerformClick()
           End Sub)
        Assert.Contains("Categoria Aggiunta.", Messaggi())
        Assert.Equal("Categorie|Penne e quaderni",
                     Negozio("SELECT concat_ws('|',b.category_name,c.category_description) FROM hikashop_category c JOIN hikashop_category b ON b.category_id=c.category_parent_id WHERE c.category_type='product' AND c.category_name='Cancelleria'"))
        Assert.Contains("Cancelleria", Ui(Function() My.Forms.ecommerce.ComboBoxCategoriaNome1.Items.Cast(Of Object)().Select(Function(x) x.ToString()).ToList()))
        ' The same name again is refused.
        Ui(Sub()
               Dim f = My.Forms.ecommerce
               f.TextBox7.Text = "Cancelleria"
               f.Button7.PerformClick()
           End Sub)
        Assert.Contains("La Categoria è già presente!", Messaggi())
        Assert.Equal(1L, Negozio("SELECT count(*) FROM hikashop_category WHERE category_name='Cancelleria'"))
    End Sub

    <Fact>
    Public Sub Ecommerce_ImportaUnProdottoNuovoDalNegozio()
        Collegato()
        ' A product the shop holds and the program does not: the shop's own entry of a new product.
        Negozio("INSERT INTO hikashop_product (product_published,product_type,product_name,product_description,product_quantity,product_code,product_tax_id,product_weight_unit,product_sort_price) " &
                "SELECT 1,'main','Gomma','Gomma bianca',5,'8001234567903',category_id,'kg',0.81967 FROM hikashop_category WHERE category_name='IVA 22%'")
        Negozio("INSERT INTO hikashop_product_category (category_id,product_id) SELECT c.category_id,p.product_id FROM hikashop_category c, hikashop_product p WHERE c.category_name='Categoria'")
        Ui(Sub() My.Forms.ecommerce.Button3.PerformClick())
        Messaggi()
        Ritira("8001234567903", 2)
        Assert.Contains("Quantità rimossa.", Messaggi())
        Dim id = Valore("SELECT ID FROM Merce WHERE CODBAR='8001234567903' AND Campo1='Gomma' AND Nota1='Gomma bianca'")
        Assert.NotNull(id)
        Assert.Equal("Gomma 1", Valore("SELECT Nome || ' ' || PrezzoV FROM Materiale WHERE Merce=" & id))
        Assert.Equal(2.0, Giacenza("8001234567903", "Magazzino"))
        Assert.Equal("2.0 Magazzino>Magazzino", Movimento("8001234567903", "CARICO"))
        Assert.Equal(3, Negozio("SELECT product_quantity FROM hikashop_product WHERE product_code='8001234567903'"))
    End Sub

    <Fact>
    Public Sub Ecommerce_SincronizzaVendite()
        Collegato()
        Pubblica(0, 3, 3D)
        ' One pen sold online: the shop's stock goes from 3 to 2.
        Negozio("UPDATE hikashop_product SET product_quantity=2")
        Ui(Sub() My.Forms.ecommerce.Button3.PerformClick())
        Assert.Equal(2.0, Giacenza(PENNA, "ecommerce"))
        Assert.Equal("1.0 ecommerce>ecommerce", Movimento(PENNA, "SCARICO"))
        ' The shop holds 5, 3 more than here: with Yes the 3 are loaded and the stock is the shop's.
        Negozio("UPDATE hikashop_product SET product_quantity=5")
        Messaggi()
        Risposte(MsgBoxResult.Yes)
        Ui(Sub() My.Forms.ecommerce.Button3.PerformClick())
        Assert.Contains("Aumentare la Qtà Locale?", String.Join(" ", Messaggi()))
        Assert.Equal(5.0, Giacenza(PENNA, "ecommerce"))
        Assert.EndsWith("; 3.0 ecommerce>ecommerce", Movimento(PENNA, "CARICO"))
    End Sub

    <Fact>
    Public Sub Ecommerce_CaricaImmagine()
        Collegato()
        Pubblica(0, 3, 3D)
        Dim immagine = Path.Combine(Path.GetTempPath(), "penna.png")
        Using b As New Drawing.Bitmap(8, 8)
            b.Save(immagine, Drawing.Imaging.ImageFormat.Png)
        End Using
        Dim nome = "penna-" & Guid.NewGuid().ToString("N") & ".png"
        ' The picture goes by FTP to the host of the shop's database, with the shop's account
        ' (./run db: the local FTP server with the shop stand-in's account).
        Ui(Sub()
               Dim f = My.Forms.ecommerce
               f.DataGridViewOnline.CurrentCell = f.DataGridViewOnline.Rows(0).Cells(1)
               f.TextBoxUsername.Text = "principale"
               f.TextBoxPassword.Text = "principale"
               f.TextBoxPercorsoImmagine.Text = immagine
               f.TextBoxNomeImmagine.Text = nome
               f.Button9.PerformClick()
           End Sub)
        Using ftp As New Net.WebClient With {.Credentials = New Net.NetworkCredential("principale", "principale")}
            For Each sotto In {"upload/", "upload/thumbnails/"}
                Dim url = "ftp://127.0.0.1/images/com_hikashop/" & sotto & nome
                Assert.Equal(File.ReadAllBytes(immagine), ftp.DownloadData(url))
                Dim togli = DirectCast(Net.WebRequest.Create(url), Net.FtpWebRequest)
                togli.Credentials = ftp.Credentials
                togli.Method = Net.WebRequestMethods.Ftp.DeleteFile
                togli.GetResponse().Close()
            Next
        End Using
    End Sub

    ' The pieces taken back are recorded for the goods taken back, also when the goods' ID and its
    ' stock row's ID differ (a second product published after the first).
    <Fact>
    Public Sub Ecommerce_RitiroDelSecondoProdotto()
        Collegato()
        Pubblica(0, 3, 3D)
        Carica("8001234567903", "Quaderno A4", 20)
        Ui(Sub() My.Forms.ecommerce.Button8.PerformClick())
        Messaggi()
        Pubblica(1, 4, 2D)
        Ritira("8001234567903", 1)
        Assert.Equal("4.0 Magazzino>ecommerce; 1.0 ecommerce>Magazzino", Movimento("8001234567903", "SPOSTAMENTO"))
        Assert.Equal("3.0 Magazzino>ecommerce", Movimento(PENNA, "SPOSTAMENTO"))
    End Sub

    ' Published again with No to "Aggiornare solo la quantità?", a product with an identifier
    ' keeps it: the shop still has one product, with the new price and the pieces added.
    <Fact>
    Public Sub Ecommerce_AggiornaTuttoUnProdottoConIdentificativo()
        Collegato()
        Esegui("UPDATE Merce SET MultiBC='BLU'")
        Esegui("UPDATE Table20 SET MultiBC='BLU'")
        Ui(Sub() My.Forms.ecommerce.Button8.PerformClick())
        Pubblica(0, 3, 3D)
        Messaggi()
        Pubblica(0, 2, 4D)
        Assert.Contains("Prodotto Aggiornato.", Messaggi())
        Assert.Equal("1|5|BLU|3.27900", Negozio("SELECT concat_ws('|',count(*),max(product_quantity),max(product_multibc),max(product_sort_price)) FROM hikashop_product"))
    End Sub

    ' One piece sold online after the grid was loaded: taking one back leaves the shop's stock
    ' less one, not the grid's.
    <Fact>
    Public Sub Ecommerce_RitiroDopoUnaVenditaOnline()
        Collegato()
        Pubblica(0, 3, 3D)
        Negozio("UPDATE hikashop_product SET product_quantity=2")
        Ritira(PENNA, 1)
        Assert.Contains("Quantità rimossa.", Messaggi())
        Assert.Equal(1, Negozio("SELECT product_quantity FROM hikashop_product"))
    End Sub

End Class
