
''' <summary>Goods and sales, rentals, contracts, agenda and inventory.</summary>
Public Class MerceTest

    ''' <summary>
    ''' Barcodes of the two products that Magazzino loads into the local database. Several tests
    ''' look these two up, sell them or move them, and ModoServer stores PENNA on the server too, so
    ''' a change here reaches all of those tests.
    ''' </summary>
    Private Const PENNA As String = "8001234567897"
    Private Const QUADERNO As String = "8001234567903"

    ' A user's click on a row of a grid: the current cell moves there, then the form's handler runs.
    Private Shared Sub Clic(f As Form, g As DataGridView, riga As Integer, Optional evento As String = "CellClick")
        ' The current cell is moved first because the handler gets only a row and column index,
        ' and any code in it that reads the grid's current cell or row has to find the clicked
        ' one. Column 1 is used both for the cell and for the event arguments.
        g.CurrentCell = g.Rows(riga).Cells(1)
        ' The handler is found by name as a non-public instance method. For example, grid
        ' DataGridView2 with evento "CellDoubleClick" calls DataGridView2_CellDoubleClick. If no
        ' method has that name, GetMethod returns Nothing and the Invoke call throws.
        f.GetType().GetMethod(g.Name & "_" & evento, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
            Invoke(f, {g, New DataGridViewCellEventArgs(1, riga)})
    End Sub

    ' Loads quantita pieces of a product through Prodotti > Carico Prodotti, as a user types them.
    Private Shared Sub Carica(codbar As String, descrizione As String, quantita As Integer)
        ' Menu item 21 opens the load form. It runs in its own Ui call, so the form is open before
        ' the second block fills it.
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem21.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.CaricoMerce
               f.TextBox1.Text = codbar
               ' An empty description after the barcode is typed marks an article the form did not
               ' find. Only then are a description and the prices 1,50 (purchase) and 3,00 (sale)
               ' typed. For a known article only the quantity is typed, so a second call adds
               ' pieces to the same article.
               If f.TextBox3.Text = "" Then
                   f.TextBox3.Text = descrizione
                   ' Amounts are typed with a decimal comma, as a user in the form's number format
                   ' would type them.
                   f.TextBox4.Text = "1,50"
                   f.TextBox9.Text = "3,00"
               End If
               f.TextBox13.Text = CStr(quantita)
               f.Button1.PerformClick()
           End Sub)
    End Sub

    ' Local database with the 2.0 stock table (Table19 '2.0'), 10 pens and 20 notebooks loaded.
    Private Shared Sub Magazzino()
        ' Returns early when the pen is already in Merce. Tests that share one database can then
        ' all call this, and the stock row and both loads happen only once.
        Pronto()
        If CLng(Valore("SELECT count(*) FROM Merce WHERE CODBAR='" & PENNA & "'")) > 0 Then Return
        ' The '2.0' row goes in before the two loads, so the loads run with the stock table
        ' already in place.
        Esegui("INSERT INTO Table19 (CODICE) VALUES ('2.0')")
        Carica(PENNA, "Penna blu", 10)
        Carica(QUADERNO, "Quaderno A4", 20)
        ' Reads and discards the messages the two loads left, so the caller's checks look only at
        ' its own steps.
        Messaggi()
    End Sub

    ' Adds 13 attachments to the contract window's grid and draws its print page on a bitmap:
    ' True when the line under the count holds ink.
    Private Shared Function StampaTrediciAllegati(f As Form, allegati As DataGridView, documento As Drawing.Printing.PrintDocument) As Boolean
        ' Each row gets a running number, the name "N" plus that number, the word "Allegato" and
        ' an empty last cell. For i = 13 the row is (13, "N13", "Allegato", "").
        For i = 1 To 13
            allegati.Rows.Add(i, "N" & i, "Allegato", "")
        Next
        ' The bitmap is cleared to white so that any pixel drawn by the print handler stands out.
        ' Both the margin and the page bounds passed below cover the whole 800 by 1200 surface.
        Using b As New Drawing.Bitmap(800, 1200), g = Drawing.Graphics.FromImage(b)
            g.Clear(Drawing.Color.White)
            ' The form's PrintPage handler is called directly with the form's own PrintDocument as
            ' sender. The page settings are Nothing, so nothing is sent to a printer.
            f.GetType().GetMethod("PrintDocument1_PrintPage", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                Invoke(f, {documento, New Drawing.Printing.PrintPageEventArgs(g, New Drawing.Rectangle(0, 0, 800, 1200), New Drawing.Rectangle(0, 0, 800, 1200), Nothing)})
            ' Scans the band y = 786 to 794 (nine rows) and x = 30 to 729 (700 columns). Any pixel
            ' whose red channel is under 128 counts as ink. A black pixel at (100, 790) gives
            ' True; an all-white band gives False. Any stops at the first dark pixel.
            Return Enumerable.Range(786, 9).Any(Function(y) Enumerable.Range(30, 700).Any(Function(x) b.GetPixel(x, y).R < 128))
        End Using
    End Function

    ''' <summary>
    ''' Totals the SCARICO quantities of one barcode by joining Movimenti to Merce. A SQL sum over
    ''' no matching rows is NULL, which is why Vendita_ScaricaIlMagazzino falls back to 0.0 when it
    ''' reads this before the first sale.
    ''' </summary>
    Private Shared Function Scarichi(codbar As String) As Object
        Return Valore("SELECT sum(m.Quantita) FROM Movimenti m JOIN Merce g ON g.ID=m.Merce WHERE g.CODBAR='" & codbar & "' AND m.Tipologia='SCARICO'")
    End Function

    <Fact>
    Public Sub CaricoMerce_NuovoArticolo_PoiAltriPezzi()
        ' Starts from the prepared state and opens the load form through menu item 21.
        Pronto()
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem21.PerformClick())
        ' Typing a barcode into TextBox1 is what makes the form look the code up and update the
        ' label of Button3.
        Ui(Sub() My.Forms.CaricoMerce.TextBox1.Text = "8001234567910")
        ' A valid 13-digit code is an EAN-13 barcode that can be printed.
        Assert.Equal("Stampa EAN-13", Ui(Function() My.Forms.CaricoMerce.Button3.Text))
        Ui(Sub()
               Dim f = My.Forms.CaricoMerce
               f.TextBox3.Text = "Righello"
               f.TextBox4.Text = "0,50"
               f.TextBox9.Text = "1,50"
               f.TextBox13.Text = "6"
               ' First load of a new article: 6 pieces, bought at 0,50 and sold at 1,50. No VAT
               ' rate is chosen.
               f.Button1.PerformClick()
           End Sub)
        Assert.Contains("La merce è stata caricata.", Messaggi())
        Dim id = Valore("SELECT ID FROM Merce WHERE CODBAR='8001234567910'")
        Assert.Equal("Righello", Valore("SELECT Campo1 FROM Merce WHERE ID=" & id))
        ' The test never chose a rate, so the stored "22" is the rate the form starts with.
        Assert.Equal("22", Valore("SELECT IVAConsigliata FROM Materiale WHERE Merce=" & id))
        ' The second load types only the barcode and 4 pieces. The description and prices must
        ' come from the article stored by the first load.
        Ui(Sub()
               Dim f = My.Forms.CaricoMerce
               f.TextBox1.Text = "8001234567910"
               f.TextBox13.Text = "4"
               f.Button1.PerformClick()
           End Sub)
        ' Two separate CARICO movements are expected, one per load, not one movement that was
        ' updated.
        Assert.Equal(2L, Valore("SELECT count(*) FROM Movimenti WHERE Merce=" & id & " AND Tipologia='CARICO'"))
        ' 6 + 4 = 10. The sum comes back as a floating-point value, so it is compared to 10.0.
        Assert.Equal(10.0, Valore("SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & id & " AND Tipologia='CARICO'"))
        ' Retyping the barcode makes the form read the article again, and its stock box must now
        ' show the 10 pieces.
        Ui(Sub() My.Forms.CaricoMerce.TextBox1.Text = "8001234567910")
        Assert.Equal("10", Ui(Function() My.Forms.CaricoMerce.TextBox14.Text))
    End Sub

    <Fact>
    Public Sub CaricoMerce_ApostrofiENotaLunga_SalvatiComeScritti()
        ' Closed first, so that the loads of Magazzino see its '2.0' row.
        Pronto()
        ' Closed again after Pronto, so that no open load form is left over when Magazzino opens
        ' it.
        Ui(Sub() My.Forms.CaricoMerce.Close())
        Magazzino()
        ' 249 letters, then an apostrophe: escaped, it would straddle the 250-character split.
        Dim nota = New String("a"c, 249) & "'b"
        ' The doubled apostrophe is SQL quoting, so the stored name has a single apostrophe. The
        ' test then checks that the form quotes that name correctly when it writes the log line.
        Esegui("INSERT INTO Magazzino (Nome) VALUES ('Negozio dell''Angolo')")
        ' Closed and reopened after the warehouse insert, so the warehouse list the form shows is
        ' read again and can include the new name.
        Ui(Sub() My.Forms.CaricoMerce.Close())
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem21.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.CaricoMerce
               f.Button2.PerformClick()
               f.ComboBox1.SelectedItem = "Negozio dell'Angolo"
               f.TextBox1.Text = "8001234567941"
               f.TextBox3.Text = "L'astuccio"
               f.TextBox4.Text = "2,00"
               f.TextBox9.Text = "4,00"
               ' The note is 251 characters. Doubled for SQL, the apostrophe takes positions 250
               ' and 251, so a cut at 250 would leave one quote in each half.
               f.TextBox26.Text = nota
               f.TextBox13.Text = "3"
               ' Combines an apostrophe in the warehouse name, one in the description and one at
               ' the edge of the note in a single load.
               f.Button1.PerformClick()
           End Sub)
        ' Only messages beginning "Unexpected error" fail the test; the normal load message is
        ' allowed.
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Dim id = Valore("SELECT ID FROM Merce WHERE CODBAR='8001234567941'")
        Assert.Equal("L'astuccio", Valore("SELECT Campo1 FROM Merce WHERE ID=" & id))
        ' An empty identifier takes the model name as typed.
        Assert.Equal("L'astuccio", Valore("SELECT MultiBC FROM Merce WHERE ID=" & id))
        ' Joining the two halves must give the typed note back exactly, with no apostrophe lost or
        ' doubled at the cut.
        Assert.Equal(nota, Valore("SELECT Nota1 || Nota2 FROM Merce WHERE ID=" & id))
        ' The stock table keeps its own copy of the note, split the same way and found by barcode
        ' in CampoA1.
        Assert.Equal(nota, Valore("SELECT Note1 || Note2 FROM Table20 WHERE CampoA1='8001234567941'"))
        ' The % wildcard skips the middle of the log text. The doubled quote in the pattern
        ' matches the single apostrophe stored in the warehouse name. Exactly one matching log
        ' line is expected.
        Assert.Equal(1L, Valore("SELECT count(*) FROM Operazioni WHERE Testo LIKE 'Movimento CARICO merce: 8001234567941 %Magazzino: Negozio dell''Angolo'"))
        ' Closed and the extra warehouse deleted, so later tests see the warehouse list as it was.
        Ui(Sub() My.Forms.CaricoMerce.Close())
        Esegui("DELETE FROM Magazzino WHERE Nome='Negozio dell''Angolo'")
    End Sub

    <Fact>
    Public Sub CaricoMerce_RicercheSenzaErrori()
        Pronto()
        ' With no goods type left, the form still opens.
        Ui(Sub() My.Forms.CaricoMerce.Close())
        ' The goods types are deleted while the form is closed, so it opens with none at all.
        Esegui("DELETE FROM TipologieMerce")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem21.PerformClick())
        ' Types are added back only after the form is open. The opening itself has already run
        ' with an empty table, and later tests get a type to use.
        Esegui("INSERT INTO TipologieMerce (Tipologia,Dato01,Dato02,Dato03,Dato04) VALUES ('Categoria','Dato1','Dato2','Dato3','Dato4')")
        Assert.True(Ui(Function() My.Forms.CaricoMerce.Visible))
        Ui(Sub()
               Dim f = My.Forms.CaricoMerce
               f.Button2.PerformClick()
               f.TextBox1.Text = "8001234567958"
               f.TextBox2.Text = "COMPASSO1"
               f.TextBox3.Text = "Compasso"
               f.TextBox4.Text = "1,00"
               f.TextBox9.Text = "2,50"
               f.TextBox13.Text = "2"
               ' Stores the compass under barcode 8001234567958 and internal code COMPASSO1 at
               ' sale price 2,50.
               f.Button1.PerformClick()
           End Sub)
        ' Drops the load message, so Assert.Empty below sees only the lookups.
        Messaggi()
        ' By internal code, with other text typed in the barcode box: the stored barcode replaces it.
        Ui(Sub()
               Dim f = My.Forms.CaricoMerce
               ' RadioButton2 switches the search to the internal code in TextBox2.
               f.RadioButton2.Checked = True
               f.TextBox2.Text = "COMPASSO1"
               ' The stray "9" is typed after the internal code. It only passes if the form
               ' overwrites TextBox1 with the barcode stored for COMPASSO1.
               f.TextBox1.Text = "9"
           End Sub)
        ' Barcode, description and sale price must all come from the stored compass, with the
        ' price in the comma format it was typed in.
        Assert.Equal({"8001234567958", "Compasso", "2,50"}, Ui(Function() {My.Forms.CaricoMerce.TextBox1.Text, My.Forms.CaricoMerce.TextBox3.Text, My.Forms.CaricoMerce.TextBox9.Text}))
        Assert.Empty(Messaggi())
        ' An article with no Materiale row is still shown, and the rate shown stays.
        Esegui("DELETE FROM Materiale WHERE Merce=" & Valore("SELECT ID FROM Merce WHERE CODBAR='8001234567958'"))
        Ui(Sub()
               Dim f = My.Forms.CaricoMerce
               f.Button2.PerformClick()
               ' The article is looked up by barcode again, now with no Materiale row behind it.
               f.TextBox1.Text = "8001234567958"
           End Sub)
        ' The description still comes from Merce, and the rate box keeps the "22" it already
        ' showed.
        Assert.Equal({"Compasso", "22"}, Ui(Function() {My.Forms.CaricoMerce.TextBox3.Text, My.Forms.CaricoMerce.ComboBox4.Text}))
        Assert.Empty(Messaggi())
        ' Twelve characters that read as a number but hold a sign are no UPC code.
        Ui(Sub() My.Forms.CaricoMerce.TextBox1.Text = "+12345678901")
        ' "No Cod Bar" is the other label of Button3, beside the "Stampa EAN-13" seen for a valid
        ' code.
        Assert.Equal("No Cod Bar", Ui(Function() My.Forms.CaricoMerce.Button3.Text))
        ' A click on the header of the empty identifier grid does nothing.
        Ui(Sub()
               Dim f = My.Forms.CaricoMerce
               f.Button2.PerformClick()
               ' Row index -1 in DataGridViewCellEventArgs is the header row, so the handler gets
               ' a click that is on no data row.
               f.GetType().GetMethod("DataGridView1_CellClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                   Invoke(f, {f.DataGridView1, New DataGridViewCellEventArgs(1, -1)})
           End Sub)
        ' TextBox16 stays empty, since no row was picked.
        Assert.Equal("", Ui(Function() My.Forms.CaricoMerce.TextBox16.Text))
        Ui(Sub() My.Forms.CaricoMerce.Close())
    End Sub

    <Fact>
    Public Sub CaricoMerceConFattura_SenzaImmagine_RigaInFattura()
        Pronto()
        ' The unit table is emptied and left with only PZ, so the invoice line can use no other
        ' unit.
        Esegui("DELETE FROM Misura")
        Esegui("INSERT INTO Misura (Nome) VALUES ('PZ')")
        ' Menu item 27 opens the load form that also builds a received invoice.
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem27.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.CaricoMerceConFattura
               f.TextBox1.Text = "8001234567927"
               f.TextBox3.Text = "Squadra"
               f.TextBox4.Text = "0,70"
               f.TextBox9.Text = "2,10"
               ' A rate of 10 is chosen for the article. It is different from the 22 chosen at 202
               ' for the invoice row, so the test can tell the two apart.
               f.ComboBox8.SelectedItem = "10"
               f.TextBox13.Text = "8"
               f.Button1.PerformClick()
           End Sub)
        Assert.Contains("La merce è stata caricata.", Messaggi())
        Dim id = Valore("SELECT ID FROM Merce WHERE CODBAR='8001234567927'")
        ' The VAT of reference is the one stored for the article.
        Assert.Equal("10", Valore("SELECT IVAConsigliata FROM Materiale WHERE Merce=" & id))
        ' One CARICO movement of 8 pieces, read back as a floating-point value.
        Assert.Equal(8.0, Valore("SELECT Quantita FROM Movimenti WHERE Merce=" & id & " AND Tipologia='CARICO'"))
        Ui(Sub()
               Dim f = My.Forms.CaricoMerceConFattura
               f.ComboBox6.SelectedItem = "22"
               ' Button7 adds the loaded article to the invoice grid using the rate chosen just
               ' above.
               f.Button7.PerformClick()
           End Sub)
        ' Cells 0, 1 and 3 of the first invoice row hold the unit, the quantity and the
        ' description. The description is expected with a trailing space, exactly as the form
        ' writes it.
        Assert.Equal({"PZ", "8", "Squadra "}, Ui(Function()
                                                      Dim r = My.Forms.CaricoMerceConFattura.DataGridView1.Rows(0)
                                                      Return {CStr(r.Cells(0).Value), CStr(r.Cells(1).Value), CStr(r.Cells(3).Value)}
                                                  End Function))
    End Sub

    <Fact>
    Public Sub CaricoMerceConFattura_CodiciStrani_NessunBloccoECodiceInternoIntatto()
        Pronto()
        ' An article already uses internal code AB'C; the doubled quote is SQL quoting. Its
        ' MultiBC is empty.
        Esegui("INSERT INTO Merce (CODBAR,CODINT,MultiBC) VALUES ('8001234560010','AB''C','')")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem27.PerformClick())
        ' Twelve characters that read as a number but hold a comma: no barcode, and no crash.
        Ui(Sub() My.Forms.CaricoMerceConFattura.TextBox1.Text = "1234567890,5")
        ' A comma inside twelve characters must give the no-barcode label without the check
        ' throwing.
        Assert.Equal("No Cod Bar", Ui(Function() My.Forms.CaricoMerceConFattura.Button3.Text))
        ' Drops whatever the odd code produced, so the next check sees only the load message.
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.CaricoMerceConFattura
               f.TextBox1.Text = "8001234569013"
               ' Typed with its apostrophe and equal to the code already stored at 214, so the
               ' form must pick a different internal code.
               f.TextBox2.Text = "AB'C"
               f.TextBox3.Text = "Righello"
               f.TextBox4.Text = "0,50"
               f.TextBox9.Text = "1,50"
               f.ComboBox8.SelectedItem = "22"
               f.TextBox13.Text = "2"
               f.Button1.PerformClick()
           End Sub)
        Assert.Contains("La merce è stata caricata.", Messaggi())
        ' The internal code in use gets a number after it; its apostrophe stays single.
        Assert.StartsWith("AB'C(", CStr(Valore("SELECT CODINT FROM Merce WHERE CODBAR='8001234569013'")))
        ' Two goods without a barcode share an identifier: loading one by its internal code leaves
        ' the other as it was, and the article row, the stock and a new identifier are its own.
        Esegui("INSERT INTO Merce (CODBAR,CODINT,Campo1,MultiBC) VALUES ('','GOM2','Gomma','Gomma'),('','GOM1','Gomma','Gomma')")
        Ui(Sub()
               Dim f = My.Forms.CaricoMerceConFattura
               ' The search by internal code is chosen. With an empty barcode, GOM1 is the only
               ' thing that tells the two goods apart.
               f.RadioButton2.Checked = True
               f.TextBox2.Text = "GOM1"
               f.TextBox3.Text = "Gomma"
               f.TextBox4.Text = "0,20"
               f.TextBox9.Text = "0,60"
               f.ComboBox8.SelectedItem = "22"
               f.TextBox13.Text = "3"
               f.Button1.PerformClick()
           End Sub)
        ' Goods are listed in insert order, so GOM2 comes first. "GOM2 0|GOM1 1" means only GOM1
        ' got a Materiale row. A load matched by the shared identifier or the empty barcode would
        ' also touch GOM2.
        Assert.Equal("GOM2 0|GOM1 1", Valore("SELECT group_concat(CODINT || ' ' || (SELECT count(*) FROM Materiale m WHERE m.Merce=g.ID), '|') FROM (SELECT * FROM Merce WHERE Campo1='Gomma' ORDER BY ID) g"))
        Ui(Sub()
               Dim f = My.Forms.CaricoMerceConFattura
               f.RadioButton2.Checked = True
               f.TextBox2.Text = "GOM1"
               ' CheckBox3 with TextBox35 set to "Gomma" brings up GOM1 again, this time by its
               ' identifier as well.
               f.CheckBox3.Checked = True
               f.TextBox35.Text = "Gomma"
           End Sub)
        ' TextBox14 shows the 3 pieces loaded for GOM1 and nothing of GOM2.
        Assert.Equal("3", Ui(Function() My.Forms.CaricoMerceConFattura.TextBox14.Text))
        ' Queues the Yes that answers the confirmation Button11 asks before it changes the
        ' identifier.
        Risposte(MsgBoxResult.Yes)
        Ui(Sub()
               My.Forms.CaricoMerceConFattura.TextBox33.Text = "Gomma blu"
               My.Forms.CaricoMerceConFattura.Button11.PerformClick()
           End Sub)
        ' Only GOM1's MultiBC becomes "Gomma blu"; GOM2 keeps "Gomma".
        Assert.Equal("GOM2 Gomma|GOM1 Gomma blu", Valore("SELECT group_concat(CODINT || ' ' || MultiBC, '|') FROM (SELECT * FROM Merce WHERE Campo1='Gomma' ORDER BY ID) g"))
        Ui(Sub() My.Forms.CaricoMerceConFattura.Close())
    End Sub

    <Fact>
    Public Sub CaricoMerceConFattura_FatturaDellAnnoPrima_NumeroDiQuellAnno()
        Pronto()
        ' Uses the year before the current one, so the invoice's year and today's year differ on
        ' any run date.
        Dim anno = Date.Today.Year - 1
        ' Invoice 7 of 1 December of that year, with an empty Numerazione. It is the number the
        ' new invoice must count on from.
        Esegui("INSERT INTO FattureR (Numero,Giorno,Mese,Anno,Numerazione) VALUES (7,1,12," & anno & ",'')")
        ' An invoice line needs a unit, which the form reads when it opens.
        If CLng(Valore("SELECT count(*) FROM Misura")) = 0 Then Esegui("INSERT INTO Misura (Nome) VALUES ('PZ')")
        ' Closed so that the reopening reads the unit table as it is now.
        Ui(Sub() My.Forms.CaricoMerceConFattura.Close())
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem27.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.CaricoMerceConFattura
               ' Dated 15 December of the previous year, the same year as invoice 7.
               f.DateTimePicker2.Value = New Date(anno, 12, 15)
               f.TextBox1.Text = "8001234569020"
               f.TextBox3.Text = "Temperino"
               f.TextBox4.Text = "0,40"
               f.TextBox9.Text = "1,20"
               f.ComboBox8.SelectedItem = "22"
               f.TextBox13.Text = "5"
               f.Button1.PerformClick()
               f.ComboBox6.SelectedItem = "22"
               f.Button7.PerformClick()
               f.TextBox20.Text = "Cartoleria Srl"
               ' Button8 registers the invoice once the supplier name is filled in.
               f.Button8.PerformClick()
           End Sub)
        Assert.Contains("Fattura Registrata", Messaggi())
        ' Numbered after the last invoice of its own year, and its line goes to it.
        Assert.Equal(anno & "|8|1", Valore("SELECT Anno || '|' || Numero || '|' || (SELECT count(*) FROM ContenutoFatturaR c WHERE c.Fattura=f.ID) FROM FattureR f WHERE ID=(SELECT max(ID) FROM FattureR)"))
        Ui(Sub() My.Forms.CaricoMerceConFattura.Close())
    End Sub

    <Fact>
    Public Sub ModMerce_CaricoAllaDataScelta()
        Magazzino()
        ' Menu item 29 opens the article edit form; Button4 looks up the barcode typed in
        ' TextBox1.
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem29.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.ModMerce
               f.TextBox1.Text = PENNA
               f.Button4.PerformClick()
           End Sub)
        Assert.Equal("Penna blu", Ui(Function() My.Forms.ModMerce.TextBox3.Text))
        ' A day below 13 must stay the day: 5 March, not 3 May.
        Dim giorno As New Date(Date.Today.Year, 3, 5)
        Ui(Sub()
               Dim f = My.Forms.ModMerce
               f.TextBox9.Text = "3,20"
               ' Both day and month of 5 March are below 13, so a swap of the two would store a
               ' different valid date rather than fail.
               f.DateTimePicker1.Value = giorno
               f.TextBox13.Text = "2"
               f.Button1.PerformClick()
           End Sub)
        Assert.Contains("Le modifiche sono state salvate.", Messaggi())
        ' The new sale price is stored as the text typed, with its decimal comma.
        Assert.Equal("3,20", Valore("SELECT Campo7 FROM Merce WHERE CODBAR='" & PENNA & "'"))
        ' The pen's newest movement, the one this edit added, must carry the chosen date and not
        ' the date the test runs.
        Assert.Equal(giorno, Valore("SELECT m.Data FROM Movimenti m JOIN Merce g ON g.ID=m.Merce WHERE g.CODBAR='" & PENNA & "' ORDER BY m.ID DESC LIMIT 1"))
    End Sub

    ' Magazzino > Cancella: a warehouse whose 2,5 pieces were all moved out to the main one (and
    ' which never received a move) is empty, so it is deleted.
    <Fact>
    Public Sub DelMagazzino_SvuotatoConSpostamenti_SiElimina()
        Pronto()
        Ui(Sub()
               ' ToList copies the open forms first. Closing a form removes it from
               ' Application.OpenForms, which would break an enumeration still running over that
               ' collection.
               For Each f In Application.OpenForms.OfType(Of DelMagazzino)().ToList()
                   f.Close()
               Next
           End Sub)
        ' Removes any warehouse of the same name left by an earlier run, so the ID read below is
        ' unique.
        Esegui("DELETE FROM Magazzino WHERE Nome='Deposito Spostato'")
        Esegui("INSERT INTO Magazzino (Nome,Citta,Via,N,Cap,Provincia,Stato,Tel,Fax,Cel,Mail,Nota1,Nota2,Nota3,Nota4) VALUES ('Deposito Spostato','Lodi','Via Po','1','26900','LO','Italia','','','','','','','','')")
        Dim w = Valore("SELECT ID FROM Magazzino WHERE Nome='Deposito Spostato'")
        ' Merce 0 marks these as test rows. CARICO of 2,5 with w as both warehouses, then
        ' SPOSTAMENTO of 2,5 from w to warehouse 1. That leaves 2,5 - 2,5 = 0, a fractional stock
        ' that ends at exactly zero.
        Esegui("INSERT INTO Movimenti (Merce,Data,Tipologia,Quantita,Magazzino1,Magazzino2,Peso) VALUES " &
               "(0,'2024-01-01 00:00:00','CARICO',2.5," & w & "," & w & ",''),(0,'2024-01-02 00:00:00','SPOSTAMENTO',2.5," & w & ",1,'')")
        Ui(Sub() My.Forms.Principale.CancellaMagazzinoToolStripMenuItem.PerformClick())
        Messaggi()
        ' Queued before the click, to answer the confirmation that deletion asks for.
        Risposte(MsgBoxResult.Yes)
        Ui(Sub()
               My.Forms.DelMagazzino.ComboBox1.SelectedItem = "Deposito Spostato"
               My.Forms.DelMagazzino.Button1.PerformClick()
               My.Forms.DelMagazzino.Close()
           End Sub)
        ' The Merce 0 movements are removed before any assertion, so a failing check cannot leave
        ' them behind.
        Esegui("DELETE FROM Movimenti WHERE Merce=0 AND Magazzino1=" & w)
        Assert.Contains("Il magazzino è stato eliminato!", Messaggi())
        Assert.Equal(0L, Valore("SELECT count(*) FROM Magazzino WHERE Nome='Deposito Spostato'"))
    End Sub

    <Fact>
    Public Sub Vendita_ScaricaIlMagazzino()
        Magazzino()
        ' Sales already recorded for the notebook by earlier tests, or 0.0 when there are none.
        Dim prima = If(Scarichi(QUADERNO), 0.0)
        ' Snapshots of the stock table's quantity and of the StatDip count, so the checks below
        ' compare by difference.
        Dim statico = CDbl(Valore("SELECT CampoN1 FROM Table20 WHERE CampoA1='" & QUADERNO & "'"))
        Dim dip = CLng(Valore("SELECT count(*) FROM StatDip"))
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem11.PerformClick())
        Ui(Sub() My.Forms.Vendita.TextBox1.Text = QUADERNO)
        Assert.Equal("Quaderno A4", Ui(Function() My.Forms.Vendita.TextBox3.Text))
        ' The stock shown before the sale is kept to check the box after it.
        Dim giacenza = CDbl(Ui(Function() My.Forms.Vendita.TextBox14.Text))
        ' A quantity of 0 asks first; the default answer No leaves the stock as it is.
        Messaggi()
        ' The quantity box still holds 0 at this point.
        Ui(Sub() My.Forms.Vendita.Button1.PerformClick())
        Assert.Contains("Vendita non eseguita.", Messaggi())
        Ui(Sub()
               Dim f = My.Forms.Vendita
               f.TextBox13.Text = "3"
               ' Three notebooks are sold.
               f.Button1.PerformClick()
           End Sub)
        Assert.Contains("La merce è stata Venduta.", Messaggi())
        ' The sale must show up three ways: 3 more SCARICO, 3 fewer in the stock table and one
        ' more StatDip row.
        Assert.Equal(prima + 3, Scarichi(QUADERNO))
        Assert.Equal(statico - 3, Valore("SELECT CampoN1 FROM Table20 WHERE CampoA1='" & QUADERNO & "'"))
        Assert.Equal(dip + 1, Valore("SELECT count(*) FROM StatDip"))
        Ui(Sub() My.Forms.Vendita.TextBox1.Text = QUADERNO)
        ' With 20 notebooks loaded and no earlier sale, the box goes from "20" to "17".
        Assert.Equal(CStr(giacenza - 3), Ui(Function() My.Forms.Vendita.TextBox14.Text))
        ' The sale list holds only the sale just made.
        Assert.Equal(1, Ui(Function() My.Forms.Vendita.DataGridView1.Rows.Count))
        ' With no customer in the register a sale goes to no customer's statistics; its reversal
        ' (right click on the row, Yes) puts the pieces back once and takes the row off the list.
        Esegui("CREATE TABLE AnagraficaDaParte AS SELECT * FROM Anagrafica")
        Esegui("DELETE FROM Anagrafica")
        Try
            ' Closed and reopened after the register is emptied, so the form starts with no
            ' customer.
            Ui(Sub() My.Forms.Vendita.Close())
            Ui(Sub() My.Forms.Principale.ToolStripMenuItem11.PerformClick())
            Ui(Sub() My.Forms.Vendita.TextBox1.Text = QUADERNO)
            Messaggi()
            Ui(Sub()
                   Dim f = My.Forms.Vendita
                   f.TextBox13.Text = "2"
                   f.Button1.PerformClick()
               End Sub)
            ' The form's own message says the sale did not go into customer statistics.
            Assert.Contains("La merce è stata Venduta (vendita non inserita nelle statistiche clienti)", Messaggi())
            ' Counts the notebook's CARICO movements; the reversal is expected to add one.
            Dim carichi = Function() Valore("SELECT count(*) FROM Movimenti m JOIN Merce g ON g.ID=m.Merce WHERE g.CODBAR='" & QUADERNO & "' AND m.Tipologia='CARICO'")
            Dim prima2 = carichi()
            ' Answers the confirmation the reversal asks.
            Risposte(MsgBoxResult.Yes)
            Ui(Sub()
                   Dim f = My.Forms.Vendita
                   ' The current cell is set first because the handler acts on the selected row.
                   ' MouseEventArgs gives a right button, one click at (10, 10), wheel 0.
                   f.DataGridView1.CurrentCell = f.DataGridView1.Rows(0).Cells(1)
                   f.GetType().GetMethod("DataGridView1_MouseDown1", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                       Invoke(f, {f.DataGridView1, New MouseEventArgs(MouseButtons.Right, 1, 10, 10, 0)})
               End Sub)
            Dim m = Messaggi()
            Assert.DoesNotContain(m, Function(x) x.StartsWith("Unexpected error"))
            Assert.Contains("Merce Stornata.", m)
            Assert.Equal(0, Ui(Function() My.Forms.Vendita.DataGridView1.Rows.Count))
            ' Exactly one CARICO more. A reversal run twice would add two.
            Assert.Equal(CLng(prima2) + 1, CLng(carichi()))
            ' The 2 pieces sold and then reversed cancel out, so the stock table again shows only
            ' the first sale's 3 fewer.
            Assert.Equal(statico - 3, Valore("SELECT CampoN1 FROM Table20 WHERE CampoA1='" & QUADERNO & "'"))
        Finally
            ' Restores the customers and drops the side table, then closes the form, so later
            ' tests see the register as before.
            Esegui("INSERT INTO Anagrafica SELECT * FROM AnagraficaDaParte")
            Esegui("DROP TABLE AnagraficaDaParte")
            Ui(Sub() My.Forms.Vendita.Close())
        End Try
    End Sub

    <Fact>
    Public Sub Carrello_AggiungiConfermaEVendi()
        Magazzino()
        ' Snapshots of the pen's stock quantity and of the StatCli count.
        Dim statico = CDbl(Valore("SELECT CampoN1 FROM Table20 WHERE CampoA1='" & PENNA & "'"))
        Dim cli = CLng(Valore("SELECT count(*) FROM StatCli"))
        Ui(Sub() My.Forms.Principale.CarrelloToolStripMenuItem.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.Carrello
               ' First throws if the pen is not listed, which would fail the test before any
               ' click.
               Dim riga = f.DataGridView2.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(2).Value) = PENNA).Index
               Clic(f, f.DataGridView2, riga, "CellDoubleClick")
               ' The double click picks the pen; 2 pieces are then added with Button1.
               f.TextBox8.Text = "2"
               f.Button1.PerformClick()
           End Sub)
        ' Exactly one open cart line is expected, so earlier tests must leave no cart open.
        Assert.Equal(1L, Valore("SELECT count(*) FROM Carrelli WHERE Concluso=0"))
        ' Answers the confirmation Button2 asks before it sells the cart.
        Risposte(MsgBoxResult.Yes)
        Ui(Sub() My.Forms.Carrello.Button2.PerformClick())
        Assert.Contains("Carrello Confermato e Venduto.", Messaggi())
        ' Selling closes every open line.
        Assert.Equal(0L, Valore("SELECT count(*) FROM Carrelli WHERE Concluso=0"))
        Assert.Equal(statico - 2, Valore("SELECT CampoN1 FROM Table20 WHERE CampoA1='" & PENNA & "'"))
        Assert.Equal(cli + 1, Valore("SELECT count(*) FROM StatCli"))
        ' The list price of the sale is the selling price of the article.
        Assert.Equal(CDbl(Valore("SELECT Campo7 FROM Merce WHERE CODBAR='" & PENNA & "'")), Valore("SELECT PrezzoListino FROM StatCli ORDER BY ID DESC LIMIT 1"))
    End Sub

    <Fact>
    Public Sub Carrello_ApertoDallaSchedaDiUnCliente()
        Pronto()
        Esegui("DELETE FROM Anagrafica WHERE Cognome='Zeta'")
        Esegui("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome) VALUES ('','Zeta','Zoe')")
        ' The ID is taken as text, the form in which it goes into TextBoxIDCli.
        Dim id = CStr(Valore("SELECT ID FROM Anagrafica WHERE Cognome='Zeta'"))
        ' As the customer card's cart button does: the ID goes in after Show, before Shown runs
        ' (Windows raises Shown later, from the message loop; here it is raised again by hand).
        Ui(Sub()
               ' Opening, filling the ID and raising Shown all happen in one Ui call. The ID is
               ' therefore in place before the handler reads it.
               My.Forms.Principale.CarrelloToolStripMenuItem.PerformClick()
               Dim f = My.Forms.Carrello
               f.TextBoxIDCli.Text = id
               ' Carrello_Shown is called with the form as sender and empty event arguments.
               f.GetType().GetMethod("Carrello_Shown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f, {f, EventArgs.Empty})
           End Sub)
        ' ComboBox2 must select the customer's ID. ComboBox1 must show surname and name, since the
        ' business name is empty.
        Assert.Equal(id, Ui(Function() CStr(My.Forms.Carrello.ComboBox2.SelectedItem)))
        Assert.Equal("Zeta Zoe", Ui(Function() My.Forms.Carrello.ComboBox1.Text))
        ' Closed without going back to a customer card.
        Ui(Sub()
               ' The ID box is cleared before Close.
               My.Forms.Carrello.TextBoxIDCli.Text = ""
               My.Forms.Carrello.Close()
           End Sub)
    End Sub

    <Fact>
    Public Sub Marketing_SiApreConIlVendutoDellaLinea()
        Magazzino()
        ' The sales statistics menu opens the Marketing form.
        Ui(Sub() My.Forms.Principale.StatisticheVenditeToolStripMenuItem.PerformClick())
        Assert.True(Ui(Function() My.Forms.Marketing.RadioButton1.Checked))
        ' DataGridView3 must list one row per stock-table row. Valore's count and the grid's count
        ' are both compared as Long.
        Assert.Equal(Valore("SELECT count(*) FROM Table20"), CLng(Ui(Function() My.Forms.Marketing.DataGridView3.Rows.Count)))
    End Sub

    <Fact>
    Public Sub Noleggio_NoleggiaERestituisci()
        Pronto()
        ' All three rental tables are emptied, so the single rental made below is the only one.
        Esegui("DELETE FROM Noleggio")
        Esegui("DELETE FROM NoleggioProdotti")
        Esegui("DELETE FROM NoleggioPunti")
        Esegui("INSERT INTO NoleggioPunti (Denominazione,Telefono,Indirizzo) VALUES ('Punto Centro','051111','Via Roma 1'),('Punto Mare','0541222','Lungomare 5')")
        ' INSERT ... SELECT takes the point's ID from its name, so BICI01 belongs to Punto Centro
        ' and BICI02 to Punto Mare.
        Esegui("INSERT INTO NoleggioProdotti (Identificativo,Targa,Modello,NSerie,Colore,Descrizione,Immagine,IDPunto) SELECT 'BICI01','','','','','Bicicletta','',ID FROM NoleggioPunti WHERE Denominazione='Punto Centro'")
        Esegui("INSERT INTO NoleggioProdotti (Identificativo,Targa,Modello,NSerie,Colore,Descrizione,Immagine,IDPunto) SELECT 'BICI02','','','','','Bicicletta','',ID FROM NoleggioPunti WHERE Denominazione='Punto Mare'")
        Ui(Sub() My.Forms.Principale.GestioneNoleggioToolStripMenuItem.PerformClick())
        Messaggi()
        ' Two Yes answers are queued, one for each click below.
        Risposte(MsgBoxResult.Yes, MsgBoxResult.Yes)
        Ui(Sub()
               Dim f = My.Forms.Noleggio
               ' Clicks the first row of DataGridView1 and then the first row of DataGridView2.
               Clic(f, f.DataGridView1, 0)
               Clic(f, f.DataGridView2, 0)
           End Sub)
        ' The card number is required.
        Risposte(MsgBoxResult.Yes)
        ' Button2 is pressed with no card number entered.
        Ui(Sub() My.Forms.Noleggio.Button2.PerformClick())
        Assert.Contains("Numero Carta Mancante!", Messaggi())
        Risposte(MsgBoxResult.Yes)
        Ui(Sub()
               Dim f = My.Forms.Noleggio
               f.Button8.PerformClick()
               f.TextBox3.Text = "4111111111111111"
               ' The card number is filled in, NumericUpDown2 is set to 10, and the rental is then
               ' confirmed.
               f.NumericUpDown2.Value = 10
               f.Button2.PerformClick()
           End Sub)
        ' Exactly one open rental.
        Assert.Equal(1L, Valore("SELECT count(*) FROM Noleggio WHERE Concluso=0"))
        Risposte(MsgBoxResult.Yes)
        Dim riconsegna = Ui(Function()
                                Dim f = My.Forms.Noleggio
                                Clic(f, f.DataGridView3, 0)
                                ' The return point is set to Punto Mare, not the Punto Centro
                                ' where BICI01 is kept. The text the combo shows is kept for the
                                ' check at 508.
                                f.ComboBox8.SelectedItem = "Punto Mare"
                                Dim punto = f.ComboBox8.Text
                                f.Button4.PerformClick()
                                Return punto
                            End Function)
        ' The rental is now closed.
        Assert.Equal(1L, Valore("SELECT count(*) FROM Noleggio WHERE Concluso=1"))
        ' The list shows the point where the item came back, and nothing fails on the way.
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        ' Cell 16 of the first listed rental must name the return point.
        Assert.Equal(riconsegna, Ui(Function() CStr(My.Forms.Noleggio.DataGridView3.Rows(0).Cells(16).Value)))
        ' Filtered by a product never rented, the list is empty and nothing fails; by the rented one, it shows its rental.
        Dim nuovo = Valore("SELECT ID FROM NoleggioProdotti WHERE Identificativo='BICI02'")
        Dim bici = Valore("SELECT ID FROM NoleggioProdotti WHERE Identificativo='BICI01'")
        ' Ticks the filter and selects the product in ComboBox2 at the same index its ID has in
        ' ComboBox4. Button3 then runs the filter, and the grid rows are counted.
        Dim righe = Function(prodotto As Object) Ui(Function()
                                                        Dim f = My.Forms.Noleggio
                                                        f.CheckBox2.Checked = True
                                                        ' FindIndex gives -1 for an ID that ComboBox4 does
                                                        ' not hold, which would set SelectedIndex to -1.
                                                        f.ComboBox2.SelectedIndex = f.ComboBox4.Items.Cast(Of Object)().ToList().FindIndex(Function(x) CStr(x) = CStr(prodotto))
                                                        f.Button3.PerformClick()
                                                        Return f.DataGridView3.Rows.Count
                                                    End Function)
        ' BICI02 was never rented, so the filtered list is empty.
        Assert.Equal(0, righe(nuovo))
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Assert.Equal(1, righe(bici))
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
    End Sub

    <Fact>
    Public Sub zNoleggio_FiltroPerUnProdottoMaiNoleggiato()
        Pronto()
        ' From here SQL runs on the server through Server, and the menu opens the z form.
        AvviaServer()
        Server("INSERT INTO NoleggioPunti (Denominazione,Telefono,Indirizzo) VALUES ('Punto Centro','051111','Via Roma 1')")
        ' The only product is BICI01, which gets the point's ID. Index 0 at 537 is therefore
        ' BICI01, and no rental is inserted in this test.
        Server("INSERT INTO NoleggioProdotti (Identificativo,Targa,Modello,NSerie,Colore,Descrizione,Immagine,IDPunto) SELECT 'BICI01','','','','','Bicicletta','',ID FROM NoleggioPunti")
        Ui(Sub() My.Forms.Principale.GestioneNoleggioToolStripMenuItem.PerformClick())
        Messaggi()
        ' Filtered by a product never rented, the list is empty and nothing fails.
        Assert.Equal(0, Ui(Function()
                               Dim f = My.Forms.zNoleggio
                               f.CheckBox2.Checked = True
                               f.ComboBox2.SelectedIndex = 0
                               f.Button3.PerformClick()
                               Return f.DataGridView3.Rows.Count
                           End Function))
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Ui(Sub() My.Forms.zNoleggio.Close())
    End Sub

    <Fact>
    Public Sub Contratti_TipologiaDiContratto()
        Pronto()
        Ui(Sub() My.Forms.Principale.ContrattiToolStripMenuItem.PerformClick())
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.Contratti
               f.TextBox2.Text = "Noleggio attrezzatura"
               ' Button1 is pressed with a name and no description.
               f.Button1.PerformClick()
           End Sub)
        Assert.Contains("Inserire Una Tipologia ed una Descrizione!", Messaggi())
        Ui(Sub()
               Dim f = My.Forms.Contratti
               f.TextBox3.Text = "Contratto tipo"
               ' The description is added and the same button is pressed again.
               f.Button1.PerformClick()
           End Sub)
        Assert.Contains("Tipologia di Contratto Inserita!", Messaggi())
        Assert.Equal("Contratto tipo", Valore("SELECT Descrizione FROM ContrattiTipologia WHERE Nome='Noleggio attrezzatura'"))
        ' The same name again, renamed, with an attachment: the file goes into the renamed type's folder.
        Dim modello = IO.Path.Combine(IO.Path.GetTempPath(), "tipologia-" & Guid.NewGuid().ToString("N") & ".txt")
        IO.File.WriteAllText(modello, "modello")
        ' Two confirmations are queued for the insert under a name that already exists.
        Risposte(MsgBoxResult.Yes, MsgBoxResult.Yes)
        Ui(Sub()
               Dim f = My.Forms.Contratti
               f.TextBox2.Text = "Noleggio attrezzatura"
               f.TextBox3.Text = "Contratto tipo"
               ' The attachment row holds a number, a count, the file name and in column 3 the
               ' full path of the file.
               f.DataGridView3.Rows.Add(0, 1, IO.Path.GetFileName(modello), modello)
               f.Button1.PerformClick()
           End Sub)
        Assert.Contains("Tipologia di Contratto Inserita!", Messaggi())
        ' The path stored for the attachment must point to a file that exists.
        Assert.True(IO.File.Exists(CStr(Valore("SELECT percorso FROM ContrattiTipologiaAllegati WHERE Descrizione='" & IO.Path.GetFileName(modello) & "'"))))
    End Sub

    <Fact>
    Public Sub Contratti_ModificaSenzaCliente_RinnovaGliAllegati_Elimina()
        Pronto()
        Dim modello = IO.Path.Combine(IO.Path.GetTempPath(), "contratti-" & Guid.NewGuid().ToString("N") & ".txt")
        IO.File.WriteAllText(modello, "modello")
        ' A contract type with one attachment pointing at the temp file. Saving without a customer
        ' must copy that file into the contract folder.
        Esegui("INSERT INTO ContrattiTipologia (Nome,Descrizione,DataCreazione,Eliminato) VALUES ('Tipo con allegato','Tipo','2026-01-01 00:00:00',0)")
        ' max(ID) right after each insert takes the new row's ID.
        Dim tipo = CStr(Valore("SELECT max(ID) FROM ContrattiTipologia"))
        Esegui("INSERT INTO ContrattiTipologiaAllegati (IDTipologia,Numero,Descrizione,percorso) VALUES (" & tipo & ",1,'Modello','" & modello & "')")
        ' Contract without a customer: IDCliente is 0.
        Esegui("INSERT INTO Contratti (IDTipologia,IDCliente,IDIntestaztione,DataStipula,DataScadenzaCheck,DataScadenza,Firmato,Saldato,Cifra,Modalitàcifra,IDFattura,IDPreventivo,Oggetto,percorso,ModalitàPagamento,CoordinatePagamento) " &
               "VALUES (" & tipo & ",0,0,'2026-01-01 00:00:00',0,'2026-12-31 00:00:00',0,0,100,'Totale',0,0,'Noleggio furgone','','Bonifico Bancario','')")
        Dim id = CStr(Valore("SELECT max(ID) FROM Contratti"))
        Dim logo = IO.Path.Combine(IO.Path.GetTempPath(), "logo-" & Guid.NewGuid().ToString("N") & ".png")
        Using b As New Drawing.Bitmap(2, 2)
            ' A real 2 by 2 PNG, so the logo path points at a loadable image.
            b.Save(logo, Drawing.Imaging.ImageFormat.Png)
        End Using
        ' The heading of the first contract holds the CCIAA and logo that expanding must show.
        Esegui("INSERT INTO ContrattiIntestazione (IDContratto,Nome,CCIAA,Logo) VALUES (" & id & ",'Negozio','MI-123','" & logo & "')")
        Esegui("INSERT INTO ContrattiCliente (IDContratto,RagSociale,Cognome,Nome) VALUES (" & id & ",'','Neri','Ugo')")
        ' A second contract, with a customer.
        Esegui("INSERT INTO Contratti (IDTipologia,IDCliente,IDIntestaztione,DataStipula,DataScadenzaCheck,DataScadenza,Firmato,Saldato,Cifra,Modalitàcifra,IDFattura,IDPreventivo,Oggetto,percorso,ModalitàPagamento,CoordinatePagamento) " &
               "VALUES (" & tipo & ",5,0,'2026-01-01 00:00:00',0,'2026-12-31 00:00:00',0,0,100,'Totale',0,0,'Con cliente','','Bonifico Bancario','')")
        ' The second contract has IDCliente 5. Expanding it in between must not leave its state on
        ' the first contract.
        Dim id2 = CStr(Valore("SELECT max(ID) FROM Contratti"))
        ' Queues a Yes and clicks the grid row whose first cell equals the given contract ID.
        Dim espandi = Sub(n As String)
                          Risposte(MsgBoxResult.Yes)
                          Ui(Sub()
                                 Dim g = My.Forms.Contratti.DataGridView1
                                 Clic(My.Forms.Contratti, g, g.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = n).Index)
                             End Sub)
                      End Sub
        ' The contract's folder under the program's data path. The save must empty it of old
        ' copies, and deletion must remove it.
        Dim cartella = IO.Path.Combine(Ui(Function() My.Forms.Principale.PercorsoDati), "Contratti", id)
        IO.Directory.CreateDirectory(cartella)
        ' An old file that the save must remove.
        IO.File.WriteAllText(IO.Path.Combine(cartella, "vecchio.txt"), "vecchio")
        ' No customer on file, so none is selected; the next test starts on new databases.
        Esegui("DELETE FROM Anagrafica")
        Try
            Ui(Sub() My.Forms.Principale.ContrattiToolStripMenuItem.PerformClick())
            ' Expanding shows each contract's own customer check, CCIAA and logo.
            espandi(id)
            espandi(id2)
            ' The second contract has a customer, so its customer check is ticked.
            Assert.True(Ui(Function() My.Forms.Contratti.CheckBox8.Checked))
            espandi(id)
            ' After going back to the first contract, its unticked check, CCIAA and logo must
            ' replace what the second showed.
            Assert.Equal({"False", "MI-123", logo}, Ui(Function() {CStr(My.Forms.Contratti.CheckBox8.Checked), My.Forms.Contratti.TextBox9.Text, My.Forms.Contratti.TextBox38.Text}))
            ' With 13 attachments the print still lists them, from the line under the count.
            Assert.True(Ui(Function() StampaTrediciAllegati(My.Forms.Contratti, My.Forms.Contratti.DataGridView6, My.Forms.Contratti.PrintDocument1)))
            ' Saved without a customer: the old copies go, the type's attachment is copied anew.
            Messaggi()
            Risposte(MsgBoxResult.Yes)
            Ui(Sub()
                   Dim f = My.Forms.Contratti
                   ' TextBox33 names the contract to modify.
                   f.TextBox33.Text = id
                   ' ComboBox3 is positioned at the index that the type's ID has in ComboBox4.
                   f.ComboBox3.SelectedIndex = f.ComboBox4.Items.Cast(Of Object)().Select(Function(x) CStr(x)).ToList().IndexOf(tipo)
                   f.TextBox34.Text = "Noleggio furgone"
                   f.TextBox35.Text = "100"
                   f.CheckBox8.Checked = False
                   ' Button10 saves the modification without a customer.
                   f.Button10.PerformClick()
               End Sub)
            Assert.Contains("Contratto Modificato!", Messaggi())
            ' The save keeps the contract's heading, CCIAA and logo.
            Assert.Equal({"MI-123", logo}, {CStr(Valore("SELECT CCIAA FROM ContrattiIntestazione WHERE IDContratto=" & id)), CStr(Valore("SELECT Logo FROM ContrattiIntestazione WHERE IDContratto=" & id))})
            ' Only the type's attachment is left in the folder; vecchio.txt is gone.
            Assert.Equal({IO.Path.GetFileName(modello)}, IO.Directory.GetFiles(cartella).Select(Function(x) IO.Path.GetFileName(x)).ToArray())
            ' Deleting the contract removes its folder with the copies in it.
            Risposte(MsgBoxResult.Yes)
            Ui(Sub()
                   Dim f = My.Forms.Contratti
                   f.TextBox33.Text = id
                   ' Button9 deletes the contract named in TextBox33, after the queued Yes.
                   f.Button9.PerformClick()
               End Sub)
            Assert.Equal(0L, Valore("SELECT count(*) FROM Contratti WHERE ID=" & id))
            Assert.False(IO.Directory.Exists(cartella))
        Finally
            ' Runs whatever the test did, so later tests do not start from the emptied register.
            NuoviDatabase()
        End Try
    End Sub

    <Fact>
    Public Sub Contratti_DatiDelNegozioSenzaLogo()
        Pronto()
        Esegui("DELETE FROM DatiFatture")
        ' One company data row, with no logo given.
        Esegui("INSERT INTO DatiFatture (ID,Nome,Via,N,CAP,Citta,Stato,Piva,CF) VALUES (1,'Negozio Prova Srl','Via Roma','10','00100','Roma (RM)','Italia','01234567890','01234567890')")
        Messaggi()
        Ui(Sub() My.Forms.Principale.ContrattiToolStripMenuItem.PerformClick())
        Assert.DoesNotContain(Messaggi(), Function(x) x.StartsWith("Unexpected error"))
        ' TextBox6 shows the company name from that row.
        Assert.Equal("Negozio Prova Srl", Ui(Function() My.Forms.Contratti.TextBox6.Text))
    End Sub

    ' ---------------------------------------------------------------- server mode (z forms)

    ' Database.mdb switched to the principale server with its administrator; the server holds one
    ' operator, one customer and the pen loaded with 10 pieces.
    Private Shared Sub ModoServer()
        ' The local setup is made ready first, then AvviaServer moves to the server.
        Pronto()
        AvviaServer()
        ' Each insert runs only when its row is missing, so repeated calls on one server add
        ' nothing twice.
        If CLng(Server("SELECT count(*) FROM Dipendenti")) = 0 Then Server("INSERT INTO Dipendenti (Cognome,Nome) VALUES ('OPERATORE','UNO')")
        If CLng(Server("SELECT count(*) FROM Anagrafica WHERE Cognome='Neri'")) = 0 Then
            Server("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,CodiceFiscale,DataNascita) VALUES ('','Neri','Ugo','','1980-05-04')")
        End If
        If CLng(Server("SELECT count(*) FROM Merce WHERE CODBAR='" & PENNA & "'")) = 0 Then
            ' The pen is written by hand: Merce, then a Materiale row with rate 22, then a CARICO
            ' of 10 in warehouse 1. CURDATE() is MySQL syntax for today.
            Server("INSERT INTO Merce (CODBAR,CODINT,Campo1,Campo2,Campo7,FornitoreNome,FornitoreID,MultiBC) VALUES ('" & PENNA & "','PEN1','Penna blu','1,50','3,00','Non definito',-1,'Penna blu')")
            Dim id = Server("SELECT ID FROM Merce WHERE CODBAR='" & PENNA & "'")
            Server("INSERT INTO Materiale (Nome,CodInterno,PrezzoV,PrezzoA,CodEsterno,Merce,IVAconsigliata) VALUES ('Penna blu','PEN1','3,00','1,50',''," & id & ",'22')")
            Server("INSERT INTO Movimenti (Merce,Data,Tipologia,Quantita,Magazzino1,Magazzino2) VALUES (" & id & ",CURDATE(),'CARICO',10,1,1)")
        End If
    End Sub

    <Fact>
    Public Sub zVenditaEzCarrello_LeggonoLArticolo()
        ModoServer()
        ' Stock is CARICO minus SCARICO; other movement types count 0.
        Dim giacenza = CDbl(Server("SELECT sum(CASE Tipologia WHEN 'CARICO' THEN Quantita WHEN 'SCARICO' THEN -Quantita ELSE 0 END) FROM Movimenti m JOIN Merce g ON g.ID=m.Merce WHERE g.CODBAR='" & PENNA & "'"))
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem11.PerformClick())
        Ui(Sub() My.Forms.zVendita.TextBox1.Text = PENNA)
        ' zVendita must show the description, the rate 22 from Materiale and that stock as text.
        Assert.Equal({"Penna blu", "22", CStr(giacenza)}, Ui(Function() {My.Forms.zVendita.TextBox3.Text, My.Forms.zVendita.TextBox19.Text, My.Forms.zVendita.TextBox14.Text}))
        Ui(Sub() My.Forms.Principale.CarrelloToolStripMenuItem.PerformClick())
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        ' The cart's product grid must list the pen's barcode in column 2.
        Assert.Contains(PENNA, Ui(Function() My.Forms.zCarrello.DataGridView2.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(2).Value)).ToArray()))
    End Sub

    <Fact>
    Public Sub zSchedaCliente_PacchettoColCliente()
        ModoServer()
        ' A package of two services S1 and one product P1, whose product is used up and services not.
        Server("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,DataNascita) VALUES ('','Abbonata','Ada','1980-03-05')")
        ' The highest ID is the customer just inserted; the lowest operator ID is used for the
        ' usage record.
        Dim idc = Server("SELECT MAX(ID) FROM Anagrafica").ToString()
        Dim idd = Server("SELECT MIN(ID) FROM Dipendenti").ToString()
        ' Package PK1: service S1 twice and product P1 once, duration 12, price 50, no discount.
        Server("INSERT INTO Pacchetti (Codice,Descrizione,Tipo,Durata,IDServizio1,NumeroS1,IDServizio2,NumeroS2,IDServizio3,NumeroS3,IDServizio4,NumeroS4,IDServizio5,NumeroS5," &
               "IDProdotto1,NumeroP1,IDProdotto2,NumeroP2,IDProdotto3,NumeroP3,IDProdotto4,NumeroP4,IDProdotto5,NumeroP5,Modo,Prezzo,Sconto) VALUES " &
               "('PK1','Piega e balsamo','QUANTITA',12,'S1',2,'',0,'',0,'',0,'',0,'P1',1,'',0,'',0,'',0,'',0,'',50,0)")
        Dim pk = Server("SELECT MAX(ID) FROM Pacchetti").ToString()
        ' The customer is subscribed to PK1 today at 50.
        Server("INSERT INTO Abbonamenti (IDPacchetto,IDCliente,DataInserimento,Prezzo) VALUES (" & pk & "," & idc & ",CURDATE(),50)")
        ' One usage of P1 under the package: the product's single piece is used up, and S1 is not
        ' used.
        Server("INSERT INTO StatisticheClienti (IDServito,IDCliente,IDServizio,IDProdotto,IDOperatore,IDPacchetto,Data,QTA,Checkx,IVA,Sconto) VALUES " &
               "('1','" & idc & "','','P1','" & idd & "','" & pk & "',CURDATE(),1,'NO',22,0)")
        Messaggi()
        Ui(Sub() My.Forms.Principale.ClientiToolStripMenuItem1.PerformClick())
        Ui(Sub()
               Dim a = My.Forms.zAnagraficaClienti
               a.DataGridView1.CurrentCell = a.DataGridView1.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(2).Value) = "Abbonata").Cells(2)
               a.Button5.PerformClick()
           End Sub)
        ' The card opens with the use in its purchases, and the package is partly used (blue), not used up (red).
        Assert.Equal(1, Ui(Function() My.Forms.zSchedaCliente.DataGridView1.Rows.Count))
        ' The package cell (row 0, column 2) is blue.
        Assert.Equal(Drawing.Color.Blue, Ui(Function() My.Forms.zSchedaCliente.DataGridView2.Rows(0).Cells(2).Style.ForeColor))
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Ui(Sub()
               My.Forms.zSchedaCliente.Close()
               My.Forms.zAnagraficaClienti.Close()
           End Sub)
    End Sub

    <Fact>
    Public Sub zSchedaCliente_AcquistiDiServiziEProdotti()
        ModoServer()
        ' A service bought alone, the same service and a product bought with a 10% discount package.
        Server("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,DataNascita) VALUES ('','Servita','Sara','1982-04-06')")
        Dim idc = Server("SELECT MAX(ID) FROM Anagrafica").ToString()
        Dim idd = Server("SELECT MIN(ID) FROM Dipendenti").ToString()
        ' A service at 20 and a stock-table product coded 7 at 8.
        Server("INSERT INTO ServiziOLD (Codice,Descrizione,Prezzo) VALUES ('T1','Taglio',20)")
        Dim ids = Server("SELECT MAX(ID) FROM ServiziOLD").ToString()
        Server("INSERT INTO Table20 (CODICE,CampoA3,CampoV2) VALUES ('7','Shampoo','8')")
        ' PK2 is a SCONTO package with a 10 percent discount and price 0.
        Server("INSERT INTO Pacchetti (Codice,Descrizione,Tipo,Durata,Modo,Prezzo,Sconto) VALUES ('PK2','Fedeltà','QUANTITA',12,'SCONTO',0,10)")
        Dim pk = Server("SELECT MAX(ID) FROM Pacchetti").ToString()
        ' Two Taglio bought alone, one Taglio and one Shampoo through PK2.
        Server("INSERT INTO StatisticheClienti (IDServito,IDCliente,IDServizio,IDProdotto,IDOperatore,IDPacchetto,Data,QTA,Checkx,IVA,Sconto) VALUES " &
               "('1','" & idc & "','" & ids & "','','" & idd & "','',CURDATE(),2,'NO',22,0)," &
               "('1','" & idc & "','" & ids & "','','" & idd & "','" & pk & "',CURDATE(),1,'NO',22,0)," &
               "('1','" & idc & "','','7','" & idd & "','" & pk & "',CURDATE(),1,'NO',22,0)")
        Messaggi()
        Ui(Sub() My.Forms.Principale.ClientiToolStripMenuItem1.PerformClick())
        Ui(Sub()
               Dim a = My.Forms.zAnagraficaClienti
               a.DataGridView1.CurrentCell = a.DataGridView1.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(2).Value) = "Servita").Cells(2)
               a.Button5.PerformClick()
           End Sub)
        ' Each purchase shows its name and price: 2 x 20, 20 less 10%, 8 less 10%.
        Assert.Equal({"Shampoo 7.2", "Taglio 18", "Taglio 40"}, Ui(Function() My.Forms.zSchedaCliente.DataGridView1.Rows.Cast(Of DataGridViewRow)().
                         Select(Function(r) r.Cells(1).Value & " " & CDbl(r.Cells(5).Value).ToString(Globalization.CultureInfo.InvariantCulture)).OrderBy(Function(x) x).ToArray()))
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Ui(Sub()
               My.Forms.zSchedaCliente.Close()
               My.Forms.zAnagraficaClienti.Close()
           End Sub)
    End Sub

    ' Loads quantita pieces of a new product at the selling price prezzo, VAT 22, through Prodotti > Carico Prodotti (zCaricoMerce).
    Private Shared Sub zCarica(codbar As String, codint As String, descrizione As String, prezzo As String, quantita As Integer)
        ' Purchase price is always 1,00 and the rate 22; only code, internal code, description,
        ' sale price and quantity vary.
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem21.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.zCaricoMerce
               f.TextBox1.Text = codbar
               f.TextBox2.Text = codint
               f.TextBox3.Text = descrizione
               f.TextBox4.Text = "1,00"
               f.TextBox9.Text = prezzo
               f.ComboBox4.SelectedItem = "22"
               f.TextBox13.Text = CStr(quantita)
               f.Button1.PerformClick()
           End Sub)
    End Sub

    <Fact>
    Public Sub zCaricoMerce_ArticoloSenzaMateriale_SiRilegge()
        ModoServer()
        ' The rubber is added only when missing, and never gets a Materiale row.
        If CLng(Server("SELECT count(*) FROM Merce WHERE CODBAR='8001234568078'")) = 0 Then
            Server("INSERT INTO Merce (CODBAR,CODINT,Campo1,Campo2,Campo7,FornitoreNome,FornitoreID,MultiBC) VALUES ('8001234568078','GOM1','Gomma','0,20','0,60','Non definito',-1,'Gomma')")
        End If
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem21.PerformClick())
        Messaggi()
        ' An article with no Materiale row is read, and the lookups after it still work.
        For Each codice In {"8001234568078", PENNA, "8001234568078"}
            Ui(Sub()
                   Dim f = My.Forms.zCaricoMerce
                   ' TextBox1 is cleared first. Setting Text to the value it already holds raises
                   ' no TextChanged, so the same code twice would not be looked up again.
                   f.TextBox1.Text = ""
                   f.TextBox1.Text = codice
               End Sub)
        Next
        ' The last lookup was the rubber.
        Assert.Equal("Gomma", Ui(Function() My.Forms.zCaricoMerce.TextBox3.Text))
        Assert.Empty(Messaggi())
        Ui(Sub() My.Forms.zCaricoMerce.Close())
    End Sub

    ' In the open zCarrello: the listed product codbar double-clicked, quantita typed, Aggiungi pressed.
    Private Shared Sub zAggiungi(codbar As String, quantita As String)
        Ui(Sub()
               Dim f = My.Forms.zCarrello
               ' First throws if the code is not listed in DataGridView2.
               Clic(f, f.DataGridView2, f.DataGridView2.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(2).Value) = codbar).Index, "CellDoubleClick")
               f.TextBox8.Text = quantita
               f.Button1.PerformClick()
           End Sub)
    End Sub

    <Fact>
    Public Sub zCarrello_PrezziConIDecimali_NelCarrelloENelVenduto()
        ModoServer()
        ' Two products whose sale prices have decimals.
        zCarica("8001234568054", "ZAI1", "Zaino", "59,90", 3)
        zCarica("8001234568061", "DIA2", "Diario", "12,45", 6)
        Ui(Sub() My.Forms.Principale.CarrelloToolStripMenuItem.PerformClick())
        Messaggi()
        zAggiungi("8001234568054", "2")
        zAggiungi("8001234568061", "1")
        ' Exactly the two add messages, nothing else.
        Assert.Equal({"Prodotto Aggiunto al Carrello!", "Prodotto Aggiunto al Carrello!"}, Messaggi())
        ' The server stores the prices with a decimal point: 59.9 and 12.45.
        Assert.Equal("ZAI1 2 59.9|DIA2 1 12.45", Server("SELECT group_concat(concat(CodInt,' ',Qtà,' ',PrezzoUn) ORDER BY ID SEPARATOR '|') FROM Carrelli WHERE Concluso=0"))
        ' 2 x 59,90 + 12,45 = 119,80 + 12,45 = 132,25.
        Assert.Equal("132,25", Ui(Function() My.Forms.zCarrello.TextBox20.Text))
        Risposte(MsgBoxResult.Yes)
        Ui(Sub() My.Forms.zCarrello.Button2.PerformClick())
        Assert.Contains("Carrello Confermato e Venduto.", Messaggi())
        ' The sold records keep the unit price with four decimals, and each line's quantity.
        Assert.Equal("8001234568054 59.9000 2|8001234568061 12.4500 1", Server("SELECT group_concat(concat(CodBar,' ',Prezzo,' ',Qta) ORDER BY ID SEPARATOR '|') FROM StatCli"))
    End Sub

    <Fact>
    Public Sub zCarrello_TabellaDue_ElencaConLIvaEVende()
        ModoServer()
        ' With the stock table (Table19 '2.0') the cart lists the goods from Table20, each with its VAT.
        Server("INSERT INTO Table19 (CODICE) VALUES ('2.0')")
        zCarica("8001234568030", "TEM1", "Temperino", "1,80", 5)
        zCarica("8001234568047", "ATL2", "Atlante", "24,00", 4)
        Ui(Sub() My.Forms.Principale.CarrelloToolStripMenuItem.PerformClick())
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        ' Cells 2, 9 and 10 are barcode, rate and stock. Sorting fixes the order: rate 22 each,
        ' stock 5 and 4.
        Assert.Equal({"8001234568030 22 5", "8001234568047 22 4"}, Ui(Function() My.Forms.zCarrello.DataGridView2.Rows.Cast(Of DataGridViewRow)().
                                                                          Select(Function(r) r.Cells(2).Value & " " & r.Cells(9).Value & " " & r.Cells(10).Value).OrderBy(Function(x) x).ToArray()))
        ' More than the 4 in stock is refused.
        zAggiungi("8001234568047", "5")
        ' Exactly the form's message, including its line break.
        Assert.Contains("La quantità desiderata supera la quantità in giacenze nel magazzino selezionato!" & vbCrLf & "Modificare per proseguire.", Messaggi())
        zAggiungi("8001234568030", "2")
        zAggiungi("8001234568047", "1")
        ' Each open line keeps its internal code, quantity, price and rate.
        Assert.Equal("TEM1 2 1.8 22|ATL2 1 24 22", Server("SELECT group_concat(concat(CodInt,' ',Qtà,' ',PrezzoUn,' ',Iva) ORDER BY ID SEPARATOR '|') FROM Carrelli WHERE Concluso=0"))
        Risposte(MsgBoxResult.Yes)
        Ui(Sub() My.Forms.zCarrello.Button2.PerformClick())
        Assert.Contains("Carrello Confermato e Venduto.", Messaggi())
        ' Ordered by barcode: 5 - 2 = 3 and 4 - 1 = 3.
        Assert.Equal("3|3", Server("SELECT group_concat(CampoN1 ORDER BY CampoA1 SEPARATOR '|') FROM Table20"))
    End Sub

    <Fact>
    Public Sub zCarrello_TabellaDue_OgniRigaConLaGiacenzaDelSuoProdotto()
        ModoServer()
        Server("INSERT INTO Table19 (CODICE) VALUES ('2.0')")
        ' The warehouse's first stock row (Table20) is the rubber's, with the least stock.
        Const GOMMA = "8001234568122", MATITA = "8001234568139", ASTUCCIO = "8001234568146"
        zCarica(GOMMA, "GOM1", "Gomma", "0,80", 3)
        zCarica(MATITA, "MAT2", "Matita", "0,50", 12)
        zCarica(ASTUCCIO, "AST3", "Astuccio", "6,00", 6)
        Ui(Sub() My.Forms.Principale.CarrelloToolStripMenuItem.PerformClick())
        zAggiungi(GOMMA, "1")
        ' Quantities 1, 10 and 5 against stocks 3, 12 and 6. Each is within its own good's stock,
        ' but 10 and 5 are above the rubber's 3.
        zAggiungi(MATITA, "10")
        zAggiungi(ASTUCCIO, "5")
        ' Each line shows its own good's stock, and the sale within it goes through.
        Assert.Equal({"3", "12", "6"}, Ui(Function() My.Forms.zCarrello.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(8).Value)).ToArray()))
        Messaggi()
        Risposte(MsgBoxResult.Yes)
        Ui(Sub() My.Forms.zCarrello.Button2.PerformClick())
        Assert.Contains("Carrello Confermato e Venduto.", Messaggi())
        ' In load order: 3 - 1 = 2, 12 - 10 = 2, 6 - 5 = 1.
        Assert.Equal("2|2|1", Server("SELECT group_concat(CampoN1 ORDER BY ID SEPARATOR '|') FROM Table20"))
        ' Two lines of the one case left go beyond its stock (not beyond the first good's 2).
        zAggiungi(ASTUCCIO, "1")
        ' Two lines of 1 against a stock of 1: each line alone fits, but their sum of 2 does not.
        zAggiungi(ASTUCCIO, "1")
        Messaggi()
        Ui(Sub() My.Forms.zCarrello.Button2.PerformClick())
        ' The form must reply with exactly its message about lines whose sum goes beyond the
        ' stock.
        Assert.Equal({"Le giacenze presenti non coprono più le quantità del carrello." & vbCrLf & "Vi sono prodotti presenti in più righe la cui somma supera la giacenza." & vbCrLf & "Modificare per procedere."}, Messaggi())
        ' The sale is refused, so both lines stay open.
        Assert.Equal(2L, CLng(Server("SELECT count(*) FROM Carrelli WHERE Concluso=0")))
    End Sub

    <Fact>
    Public Sub zSpostaMerce_TabellaDue_CercaPerCodiceABarre()
        ModoServer()
        Server("INSERT INTO Table19 (CODICE) VALUES ('2.0')")
        Const RIGA = "8001234568153"
        ' Seven rulers are loaded with the stock table in place.
        zCarica(RIGA, "RIG1", "Riga 50 cm", "2,00", 7)
        ' With the stock table the search by barcode lists the good (its Merce ID) with its stock.
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem32.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.zSpostaMerce
               ' ComboBox1 takes its first warehouse, and RadioButton2 makes Button2 search by
               ' barcode.
               f.ComboBox1.SelectedIndex = 0
               f.RadioButton2.Checked = True
               f.TextBox1.Text = RIGA
               f.Button2.PerformClick()
           End Sub)
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        ' Cell 0 is the good's ID in Merce, cell 1 its stock of 7.
        Assert.Equal({Server("SELECT ID FROM Merce WHERE CODBAR='" & RIGA & "'").ToString(), "7"},
                     Ui(Function() {CStr(My.Forms.zSpostaMerce.DataGridView1.Rows(0).Cells(0).Value), CStr(My.Forms.zSpostaMerce.DataGridView1.Rows(0).Cells(1).Value)}))
    End Sub

    <Fact>
    Public Sub zCaricoMerceConFattura_DueRighe_PrezzoEIvaInFattura()
        ' A new server without ModoServer's pen: its hand-written Materiale row has the empty external
        ' code that the program never stores, and the form's code list would pick it up.
        Pronto()
        AvviaServer()
        ' The invoice lines take their unit from Dati Fatture/DDT > Misure.
        Ui(Sub() My.Forms.Principale.MisureToolStripMenuItem1.PerformClick())
        Ui(Sub()
               ' Button3 of the units form stores PZ.
               My.Forms.zGestMisura.TextBox2.Text = "PZ"
               My.Forms.zGestMisura.Button3.PerformClick()
           End Sub)
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem27.PerformClick())
        ' Genera Codice on a server with no 13-digit code of the 100 series gives the first valid EAN-13.
        Risposte(MsgBoxResult.Yes)
        ' Button4, after the queued Yes, writes the code it generates into TextBox1.
        Ui(Sub() My.Forms.zCaricoMerceConFattura.Button4.PerformClick())
        Assert.Equal("1000000000009", Ui(Function() My.Forms.zCaricoMerceConFattura.TextBox1.Text))
        ' Two products at sale price 40,00, with purchase prices 25,50 and 7,25 and quantities 3
        ' and 2. Each iteration queues one Yes.
        For Each p In {({"8001234568078", "Calcolatrice", "25,50", "3"}), ({"8001234568085", "Cucitrice", "7,25", "2"})}
            ' No goods type: the form asks whether to load all the same.
            Risposte(MsgBoxResult.Yes)
            Ui(Sub()
                   Dim f = My.Forms.zCaricoMerceConFattura
                   f.TextBox1.Text = p(0)
                   f.TextBox3.Text = p(1)
                   f.TextBox4.Text = p(2)
                   f.TextBox9.Text = "40,00"
                   f.ComboBox8.SelectedItem = "22"
                   f.TextBox13.Text = p(3)
                   f.Button1.PerformClick()
                   f.ComboBox6.SelectedItem = "22"
                   f.Button7.PerformClick()
               End Sub)
        Next
        Messaggi()
        ' Without the supplier the invoice is not registered.
        Ui(Sub() My.Forms.zCaricoMerceConFattura.Button8.PerformClick())
        Assert.Contains("Dati insufficienti per registrare la Fattura!!!", Messaggi())
        ' A refused registration stores no invoice lines.
        Assert.Equal(0L, CLng(Server("SELECT count(*) FROM ContenutoFatturaR")))
        Ui(Sub()
               Dim f = My.Forms.zCaricoMerceConFattura
               f.TextBox20.Text = "Cartoleria Srl"
               f.Button8.PerformClick()
           End Sub)
        Assert.Contains("Fattura Registrata", Messaggi())
        ' Rate as a fraction (0.2200). Prez3 equals the unit price, since no discount was typed.
        Assert.Equal("3 25.50 0.2200 25.5000|2 7.25 0.2200 7.2500", Server("SELECT group_concat(concat(Quantità,' ',PrezzoUni,' ',AliquotaIVA,' ',Prez3) ORDER BY ID SEPARATOR '|') FROM ContenutoFatturaR"))
        ' The received invoice as Modifica Fattura Ricevuta shows it.
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem17.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.zModFatturaR
               ' The year and the month are picked from the registered invoice's own values. First
               ' throws if the combo lacks them.
               f.ComboBox1.SelectedItem = f.ComboBox1.Items.Cast(Of Object)().First(Function(x) CStr(x) = CStr(Server("SELECT Anno FROM FattureR")))
               f.ComboBox9.SelectedItem = f.ComboBox9.Items.Cast(Of Object)().First(Function(x) CInt(x) = CInt(Server("SELECT Mese FROM FattureR")))
           End Sub)
        ' The modify form shows quantity, price with a decimal comma and the rate as 22.
        Assert.Equal({"3 25,50 22", "2 7,25 22"}, Ui(Function() My.Forms.zModFatturaR.DataGridView1.Rows.Cast(Of DataGridViewRow)().
                                                         Select(Function(r) r.Cells(1).Value & " " & r.Cells(4).Value & " " & r.Cells(6).Value).ToArray()))
    End Sub

    <Fact>
    Public Sub zCaricoMerceConFattura_FatturaDellAnnoPrima_NumeroDiQuellAnno()
        Pronto()
        AvviaServer()
        Dim anno = Date.Today.Year - 1
        ' Invoice 7 of 1 December of the previous year, on the server.
        Server("INSERT INTO FattureR (Numero,Giorno,Mese,Anno,Numerazione) VALUES (7,1,12," & anno & ",'')")
        Server("INSERT INTO Misura (Nome) VALUES ('PZ')")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem27.PerformClick())
        ' No goods type: the form asks whether to load all the same.
        Risposte(MsgBoxResult.Yes)
        Ui(Sub()
               Dim f = My.Forms.zCaricoMerceConFattura
               f.DateTimePicker2.Value = New Date(anno, 12, 15)
               f.TextBox1.Text = "8001234569037"
               f.TextBox3.Text = "Temperino"
               f.TextBox4.Text = "0,40"
               f.TextBox9.Text = "1,20"
               f.ComboBox8.SelectedItem = "22"
               f.TextBox13.Text = "5"
               f.Button1.PerformClick()
               f.ComboBox6.SelectedItem = "22"
               f.Button7.PerformClick()
               f.TextBox20.Text = "Cartoleria Srl"
               f.Button8.PerformClick()
           End Sub)
        Assert.Contains("Fattura Registrata", Messaggi())
        ' Numbered after the last invoice of its own year, and its line goes to it.
        Assert.Equal(anno & "|8|1", CStr(Server("SELECT concat(Anno,'|',Numero,'|',(SELECT count(*) FROM ContenutoFatturaR c WHERE c.Fattura=f.ID)) FROM FattureR f ORDER BY ID DESC LIMIT 1")))
        ' A barcode with an apostrophe is looked up without an error.
        Messaggi()
        ' The apostrophe is part of the code typed.
        Ui(Sub() My.Forms.zCaricoMerceConFattura.TextBox1.Text = "L'ORO")
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        ' The box is emptied so the next load does not start from that code.
        Ui(Sub() My.Forms.zCaricoMerceConFattura.TextBox1.Text = "")
        ' Two goods without a barcode share an identifier: loading one by its internal code leaves
        ' the other as it was, and the article row, the stock and a new identifier are its own.
        Server("INSERT INTO Merce (CODBAR,CODINT,Campo1,MultiBC) VALUES ('','GOM2','Gomma','Gomma'),('','GOM1','Gomma','Gomma')")
        Risposte(MsgBoxResult.Yes)
        Ui(Sub()
               Dim f = My.Forms.zCaricoMerceConFattura
               f.RadioButton2.Checked = True
               f.TextBox2.Text = "GOM1"
               f.TextBox3.Text = "Gomma"
               f.TextBox4.Text = "0,20"
               f.TextBox9.Text = "0,60"
               f.ComboBox8.SelectedItem = "22"
               f.TextBox13.Text = "3"
               f.Button1.PerformClick()
           End Sub)
        ' {0} is filled once with the Materiale count and once with MultiBC. The rows are in ID
        ' order, so GOM2 comes first.
        Const GOMME = "SELECT group_concat(concat(CODINT,' ',{0}) ORDER BY ID SEPARATOR '|') FROM Merce g WHERE Campo1='Gomma'"
        Assert.Equal("GOM2 0|GOM1 1", CStr(Server(String.Format(GOMME, "(SELECT count(*) FROM Materiale m WHERE m.Merce=g.ID)"))))
        Ui(Sub()
               Dim f = My.Forms.zCaricoMerceConFattura
               f.RadioButton2.Checked = True
               f.TextBox2.Text = "GOM1"
               f.CheckBox3.Checked = True
               f.TextBox35.Text = "Gomma"
           End Sub)
        ' Stock 3 is GOM1's own load.
        Assert.Equal("3", Ui(Function() My.Forms.zCaricoMerceConFattura.TextBox14.Text))
        Risposte(MsgBoxResult.Yes)
        Ui(Sub()
               My.Forms.zCaricoMerceConFattura.TextBox33.Text = "Gomma blu"
               My.Forms.zCaricoMerceConFattura.Button11.PerformClick()
           End Sub)
        ' Only GOM1's identifier changed.
        Assert.Equal("GOM2 Gomma|GOM1 Gomma blu", CStr(Server(String.Format(GOMME, "MultiBC"))))
    End Sub

    <Fact>
    Public Sub zContratti_TipologiaEContratto()
        ModoServer()
        ' Rows from earlier runs are removed, so the lookups by name and subject find one row
        ' each.
        Server("DELETE FROM Contratti WHERE Oggetto='Assistenza cassa'")
        Server("DELETE FROM ContrattiTipologia WHERE Nome='Assistenza annuale'")
        Ui(Sub() My.Forms.Principale.ContrattiToolStripMenuItem.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.zContratti
               ' DateTimePicker1 gives the type's creation date.
               f.DateTimePicker1.Value = New Date(Date.Today.Year, 12, 15)
               f.TextBox2.Text = "Assistenza annuale"
               f.TextBox3.Text = "Contratto di assistenza"
               f.Button1.PerformClick()
           End Sub)
        ' The stored date must be the chosen 15 December.
        Assert.Equal(New Date(Date.Today.Year, 12, 15), Server("SELECT DataCreazione FROM ContrattiTipologia WHERE Nome='Assistenza annuale'"))
        Messaggi()
        Dim logo = IO.Path.Combine(IO.Path.GetTempPath(), "logo-" & Guid.NewGuid().ToString("N") & ".png")
        Using b As New Drawing.Bitmap(2, 2)
            b.Save(logo, Drawing.Imaging.ImageFormat.Png)
        End Using
        Ui(Sub()
               Dim f = My.Forms.zContratti
               f.ComboBox3.SelectedItem = "Assistenza annuale"
               f.TextBox9.Text = "MI-123"
               f.TextBox38.Text = logo
               f.TextBox34.Text = "Assistenza cassa"
               ' The amount is typed with a comma; the server holds 120.
               f.TextBox35.Text = "120,00"
               f.DateTimePicker3.Value = New Date(Date.Today.Year, 4, 2)
               ' Button11 inserts the contract with the type, heading, subject, amount and
               ' stipulation date above.
               f.Button11.PerformClick()
           End Sub)
        Assert.Contains("Contratto Inserito!", Messaggi())
        Assert.Equal(New Date(Date.Today.Year, 4, 2), Server("SELECT DataStipula FROM Contratti WHERE Oggetto='Assistenza cassa'"))
        Assert.Equal(120.0, CDbl(Server("SELECT Cifra FROM Contratti WHERE Oggetto='Assistenza cassa'")))
        ' Column 3 of the contract list holds the subject.
        Assert.Contains("Assistenza cassa", Ui(Function() My.Forms.zContratti.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(3).Value)).ToArray()))
        ' Expanded after a contract without customer, it shows its customer check, CCIAA and logo.
        Risposte(MsgBoxResult.Yes)
        Ui(Sub()
               Dim f = My.Forms.zContratti
               ' The fields are reset first, so what they show after the click can only come from
               ' the stored contract.
               f.CheckBox8.Checked = False
               f.TextBox9.Text = ""
               f.TextBox38.Text = ""
               Clic(f, f.DataGridView1, f.DataGridView1.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(3).Value) = "Assistenza cassa").Index)
           End Sub)
        ' Expanded, the contract shows its customer check ticked and its heading's CCIAA and logo.
        Assert.Equal({"True", "MI-123", logo}, Ui(Function() {CStr(My.Forms.zContratti.CheckBox8.Checked), My.Forms.zContratti.TextBox9.Text, My.Forms.zContratti.TextBox38.Text}))
        ' With 13 attachments the print still lists them, from the line under the count.
        Assert.True(Ui(Function() StampaTrediciAllegati(My.Forms.zContratti, My.Forms.zContratti.DataGridView6, My.Forms.zContratti.PrintDocument1)))
    End Sub

    <Fact>
    Public Sub zScadenzarioEzInventario_SiApronoConIDati()
        ModoServer()
        Server("DELETE FROM Scadenzario WHERE Campo1='Prova agenda'")
        ' An agenda entry for today at Orario 5, not done ('N').
        Server("INSERT INTO Scadenzario (Data,Orario,Campo1,Nota1,Datainserimento,Fatto) VALUES (CURDATE(),5,'Prova agenda','Consegna',CURDATE(),'N')")
        Ui(Sub() My.Forms.Principale.ScadenzarioToolStripMenuItem.PerformClick())
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        ' The row count is checked exactly.
        Assert.Equal(72, Ui(Function() My.Forms.zScadenzario.DataGridView1.Rows.Count))
        Ui(Sub() My.Forms.Principale.InventarioMagazzinoToolStripMenuItem.PerformClick())
        ' Button1 runs the inventory.
        Ui(Sub() My.Forms.zInventarioMagazzini.Button1.PerformClick())
        Dim giacenza = CDbl(Server("SELECT sum(CASE Tipologia WHEN 'CARICO' THEN Quantita WHEN 'SCARICO' THEN -Quantita ELSE 0 END) FROM Movimenti m JOIN Merce g ON g.ID=m.Merce WHERE g.CODBAR='" & PENNA & "'"))
        ' The pen's row (barcode in cell 2) shows in cell 1 the stock computed from the movements.
        Assert.Equal(CStr(giacenza), Ui(Function() CStr(My.Forms.zInventarioMagazzini.DataGridView1.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(2).Value) = PENNA).Cells(1).Value)))
    End Sub

    <Fact>
    Public Sub Vendita_CategoriaSenzaTipologia()
        ' An article whose category has no TipologieMerce row loads with empty category labels.
        Magazzino()
        ' Campo10 names a category that no goods type has.
        Esegui("UPDATE Merce SET Campo10='Senza tipologia' WHERE CODBAR='" & QUADERNO & "'")
        Try
            Ui(Sub() My.Forms.Principale.ToolStripMenuItem11.PerformClick())
            Messaggi()
            Ui(Sub() My.Forms.Vendita.TextBox1.Text = QUADERNO)
            ' TextBox12 shows the category as stored, and Label5 stays empty.
            Assert.Equal({"Quaderno A4", "Senza tipologia", ""}, Ui(Function() {My.Forms.Vendita.TextBox3.Text, My.Forms.Vendita.TextBox12.Text, My.Forms.Vendita.Label5.Text}))
            Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Finally
            ' Restores the category and closes the form even when a check fails.
            Esegui("UPDATE Merce SET Campo10='' WHERE CODBAR='" & QUADERNO & "'")
            Ui(Sub() My.Forms.Vendita.Close())
        End Try
    End Sub

    <Fact>
    Public Sub zCaricoMerce_InvioSulCodiceInterno_RiempieSenzaErrori()
        ModoServer()
        If CLng(Server("SELECT count(*) FROM Merce WHERE CODINT='SENZABC'")) = 0 Then
            ' An article whose barcode is NULL, added only if missing.
            Server("INSERT INTO Merce (CODBAR,CODINT,Campo1,FornitoreNome,FornitoreID,MultiBC) VALUES (NULL,'SENZABC','Senza codice','Non definito',-1,'Senza codice')")
        End If
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem21.PerformClick())
        Messaggi()
        ' Enter on an internal code brings the article's barcode and then its data; for an article
        ' stored without a barcode the barcode box stays empty.
        For Each p In {({"PEN1", PENNA}), ({"SENZABC", ""})}
            Ui(Sub()
                   Dim f = My.Forms.zCaricoMerce
                   ' The barcode box is emptied first, so an empty result for SENZABC cannot be
                   ' left over from the pen.
                   f.TextBox1.Text = ""
                   f.TextBox2.Text = p(0)
                   ' ChrW(13) is Enter, handed straight to the KeyPress handler of TextBox2.
                   f.GetType().GetMethod("TextBox2_KeyPress", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                       Invoke(f, {f.TextBox2, New KeyPressEventArgs(ChrW(13))})
               End Sub)
            Assert.Equal(p(1), Ui(Function() My.Forms.zCaricoMerce.TextBox1.Text))
        Next
        Assert.Empty(Messaggi())
        Ui(Sub() My.Forms.zCaricoMerce.Close())
    End Sub

    <Fact>
    Public Sub zCaricoMerce_CodiceInternoGiaDoppio_NeProponeUnoLibero()
        ModoServer()
        ' Removes every DOPPIO code from earlier runs.
        Server("DELETE FROM Merce WHERE CODINT LIKE 'DOPPIO%'")
        Server("INSERT INTO Merce (CODBAR,CODINT,Campo1,FornitoreNome,FornitoreID,MultiBC) VALUES ('8001234568153','DOPPIO','Doppio','Non definito',-1,'Doppio'),('8001234568160','DOPPIO-X','Doppio','Non definito',-1,'Doppio'),('8001234568177','DOPPIO-X','Doppio','Non definito',-1,'Doppio')")
        ' Two articles already share the code that the form proposes next.
        Dim dopo = CLng(Server("SELECT max(ID) FROM Merce")) + 1
        Server("UPDATE Merce SET CODINT='DOPPIO(" & dopo & ")' WHERE CODINT='DOPPIO-X'")
        zCarica("8001234568184", "DOPPIO", "Nuovo", "2,00", 1)
        Messaggi()
        Assert.Equal("DOPPIO(" & (dopo + 1) & ")", CStr(Server("SELECT CODINT FROM Merce WHERE CODBAR='8001234568184'")))
        Ui(Sub() My.Forms.zCaricoMerce.Close())
    End Sub

    <Fact>
    Public Sub CaricoMerceConFattura_ScontoSottoUnEuro_RigaScontataUnaVolta()
        Pronto()
        If CLng(Valore("SELECT count(*) FROM Misura")) = 0 Then Esegui("INSERT INTO Misura (Nome) VALUES ('PZ')")
        Ui(Sub() My.Forms.CaricoMerceConFattura.Close())
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem27.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.CaricoMerceConFattura
               f.TextBox1.Text = "8001234569044"
               f.TextBox3.Text = "Goniometro"
               f.TextBox4.Text = "10,00"
               f.TextBox9.Text = "20,00"
               f.ComboBox8.SelectedItem = "22"
               f.TextBox13.Text = "2"
               f.Button1.PerformClick()
               f.ComboBox6.SelectedItem = "22"
               ' TextBox28 holds the discount as an amount under one euro.
               f.TextBox28.Text = "0,50"
               f.Button7.PerformClick()
           End Sub)
        Messaggi()
        ' (2 x 10 - 0,50) + 22% = 23,79; then the row modified with 0,40: (20 - 0,40) + 22% = 23,91.
        Assert.Equal(23.79, Ui(Function() CDbl(My.Forms.CaricoMerceConFattura.DataGridView1.Rows(0).Cells(8).Value)))
        Ui(Sub()
               Dim f = My.Forms.CaricoMerceConFattura
               ' Clicking the row selects it for Button10, which modifies it with the new
               ' discount.
               Clic(f, f.DataGridView1, 0)
               f.TextBox28.Text = "0,40"
               f.Button10.PerformClick()
           End Sub)
        Assert.Equal(23.91, Ui(Function() CDbl(My.Forms.CaricoMerceConFattura.DataGridView1.Rows(0).Cells(8).Value)))
        Ui(Sub() My.Forms.CaricoMerceConFattura.Close())
    End Sub

    <Fact>
    Public Sub zCaricoMerceConFattura_ScontoSottoUnEuro_RigaScontataUnaVolta()
        Pronto()
        AvviaServer()
        Server("INSERT INTO Misura (Nome) VALUES ('PZ')")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem27.PerformClick())
        ' No goods type: the form asks whether to load all the same.
        Risposte(MsgBoxResult.Yes)
        Ui(Sub()
               Dim f = My.Forms.zCaricoMerceConFattura
               f.TextBox1.Text = "8001234569051"
               f.TextBox3.Text = "Goniometro"
               f.TextBox4.Text = "10,00"
               f.TextBox9.Text = "20,00"
               f.ComboBox8.SelectedItem = "22"
               f.TextBox13.Text = "2"
               f.Button1.PerformClick()
               f.ComboBox6.SelectedItem = "22"
               ' Same steps as the local form, on the server's z form.
               f.TextBox28.Text = "0,50"
               f.Button7.PerformClick()
           End Sub)
        Messaggi()
        ' (2 x 10 - 0,50) + 22% = 23,79; then the row modified with 0,40: (20 - 0,40) + 22% = 23,91.
        Assert.Equal(23.79, Ui(Function() CDbl(My.Forms.zCaricoMerceConFattura.DataGridView1.Rows(0).Cells(8).Value)))
        Ui(Sub()
               Dim f = My.Forms.zCaricoMerceConFattura
               ' Row 0 is selected before Button10 changes its discount.
               Clic(f, f.DataGridView1, 0)
               f.TextBox28.Text = "0,40"
               f.Button10.PerformClick()
           End Sub)
        Assert.Equal(23.91, Ui(Function() CDbl(My.Forms.zCaricoMerceConFattura.DataGridView1.Rows(0).Cells(8).Value)))
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Ui(Sub() My.Forms.zCaricoMerceConFattura.Close())
    End Sub

    <Fact>
    Public Sub InsFatturaR_ScontoSottoUnEuro_RigaComeLeAltreScontate()
        Pronto()
        If CLng(Valore("SELECT count(*) FROM Misura WHERE Nome='PZ'")) = 0 Then Esegui("INSERT INTO Misura (Nome) VALUES ('PZ')")
        ' The form opens only with the company data of the invoice heading.
        If CLng(Valore("SELECT count(*) FROM DatiFatture")) = 0 Then Esegui("INSERT INTO DatiFatture (ID,Nome,Via,N,CAP,Citta,Stato,Piva,CF) VALUES (1,'Negozio Prova Srl','Via Roma','10','00100','Roma (RM)','Italia','01234567890','01234567890')")
        ' Closed so that it reopens with the unit and company data now present.
        Ui(Sub() My.Forms.InsFatturaR.Close())
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem16.PerformClick())
        Messaggi()
        ' (3 x 0,99 - 0,50) + 22% = 3,01; then the row modified with 0,60: (2,97 - 0,60) + 22% = 2,89.
        Ui(Sub() RigaDocumento(My.Forms.InsFatturaR, "PZ", "3", "Gomma", "0,99", "22", "0,50"))
        Assert.Equal(3.01, Ui(Function() CDbl(My.Forms.InsFatturaR.DataGridView1.Rows(0).Cells(8).Value)))
        Ui(Sub()
               Dim f = My.Forms.InsFatturaR
               Clic(f, f.DataGridView1, 0)
               ' In this form the row discount is typed into TextBox14.
               f.TextBox14.Text = "0,60"
               f.Button10.PerformClick()
           End Sub)
        Assert.Equal(2.89, Ui(Function() CDbl(My.Forms.InsFatturaR.DataGridView1.Rows(0).Cells(8).Value)))
        Ui(Sub() My.Forms.InsFatturaR.Close())
    End Sub

    <Fact>
    Public Sub zModFatturaR_SenzaAliquoteESalvataggioFallito_RigheIntatte()
        Pronto()
        AvviaServer()
        Dim oggi = Date.Today
        Server("INSERT INTO Fornitori (RagioneSociale,Cognome,Nome,ResCitta,Piva) VALUES ('Ingrosso Fatture Spa','','','Bergamo','09876543210')")
        ' Invoice 1 has no VAT-rates row; the lines of invoice 2 have no Prez3, as Lista Fatture
        ' Ricevute stores them, so its load stops halfway with the grid half filled.
        For n = 1 To 2
            ' Invoices 1 and 2 dated today, with NumeroRBis F-1 and F-2.
            Server("INSERT INTO FattureR (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione,NumeroRBis) VALUES (" & n & "," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Contanti',0,0,0,'','','F-" & n & "')")
            Dim id = Server("SELECT max(ID) FROM FattureR")
            Server("INSERT INTO ClienteFatturaR (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & id & ",'Ingrosso Fatture Spa','','','','','','Bergamo','','','','','R')")
            ' Only invoice 2 gets a rates row (0, 4, 10, 22).
            If n = 2 Then Server("INSERT INTO IvaFattureR (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id & ",0,4,10,22)")
            ' Each invoice gets Sedia 2 x 60 and Tavolo 1 x 100 at 0.22. Prez3 is 60 and 100 for
            ' invoice 1, NULL for invoice 2.
            Server("INSERT INTO ContenutoFatturaR (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & id & ",'Sedia','PZ',2,60,0.22,0,''," & If(n = 1, "60", "NULL") & ")," &
                   "(" & id & ",'Tavolo','PZ',1,100,0.22,0,''," & If(n = 1, "100", "NULL") & ")")
        Next
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem17.PerformClick())
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.zModFatturaR
               Voce(f.ComboBox1, oggi.Year)
               Voce(f.ComboBox9, oggi.Month)
           End Sub)
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        ' Invoice 1 loads whole despite having no rates row, with prices in comma format.
        Assert.Equal({"2 60,00", "1 100,00"}, Ui(Function() My.Forms.zModFatturaR.DataGridView1.Rows.Cast(Of DataGridViewRow)().
                                                   Select(Function(r) r.Cells(1).Value & " " & r.Cells(4).Value).ToArray()))
        ' ComboBox7 switches to invoice 2, whose lines lack Prez3.
        Ui(Sub() Voce(My.Forms.zModFatturaR.ComboBox7, 2))
        Messaggi()
        ' Saving the half-filled grid fails, and the invoice keeps its stored lines.
        Ui(Sub() My.Forms.zModFatturaR.Button6.PerformClick())
        ' Here an "Unexpected error" message is the expected outcome.
        Assert.Contains(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        ' Invoice 2 keeps its two stored lines.
        Assert.Equal(2L, CLng(Server("SELECT count(*) FROM ContenutoFatturaR c JOIN FattureR f ON f.ID=c.Fattura WHERE f.Numero=2")))
        Ui(Sub() My.Forms.zModFatturaR.Close())
    End Sub
End Class
