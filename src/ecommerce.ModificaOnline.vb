' Keeps the local OleDb warehouse database and the MySQL online shop in step for the ecommerce
' form. Local stock moves are recorded with their log entries, an existing shop product is
' rewritten from the edit fields, and a local product is created from the selected online grid
' row. Local work runs on the shared objConnection, which methods open when it is closed, while
' shop work opens its own MySqlConnection from the settings boxes. Button4 and Button3 refuse to
' act while PictureBoxCollegamento is red. ControlloNuovoProdotto calls RicavaCodInt for a fresh
' internal code and RicavaIDdamerce for the new Merce ID, then writes the rows that hang off that
' ID.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Partial Public Class ecommerce
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes a SPOSTAMENTO movement for NumericUpDown2 units of the product, with Magazzino1 from
    ''' TextBoxIDmagazzino and Magazzino2 from ComboBoxIDMag, then a readable line in Operazioni.
    ''' Any runtime error jumps to Errore, and a successful run also falls through to Errore, where
    ''' Err.Number is 0 and nothing happens.
    ''' </summary>
    Private Sub SpostaLaMerce2()
        On Error GoTo Errore

        Dim sql As String
        Dim varIDmerce As Object

        ' A grid with no current row makes CurrentRow Nothing, and the resulting error is handled
        ' at Errore.
        varIDmerce = RicavaIDtab20(TextBox2.Text, DataGridViewOnline.CurrentRow.Cells(9).Value.ToString)
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        Dim objCmd, objCmd2 As OleDbCommand
        Dim objDa, objDa2 As OleDbDataAdapter
        Dim OraSistema As Date = Date.Today
        Dim Data As Date = OraSistema.Date
        Dim sqlZero As String

        Dim sqlNote As String

        ' OleDb binds ? by position, so the five parameters below must stay in the order Merce,
        ' Data, Quantita, Magazzino1, Magazzino2. Only Tipologia is fixed in the text.
        sqlZero = "INSERT INTO Movimenti (Merce,Data,Tipologia,Quantita,Magazzino1,Magazzino2) VALUES(?,?,'SPOSTAMENTO',?,?,?)"


        objCmd = New OleDbCommand(sqlZero, objConnection)
        objCmd.Parameters.AddWithValue("?", varIDmerce)
        ' The date is sent as unpadded day/month/year text, so the 5th of March becomes 5/3/
        ' followed by the year.
        objCmd.Parameters.AddWithValue("?", Data.Day & "/" & Data.Month & "/" & Data.Year)
        objCmd.Parameters.AddWithValue("?", CStr(NumericUpDown2.Value * 1))
        objCmd.Parameters.AddWithValue("?", TextBoxIDmagazzino.Text)
        objCmd.Parameters.AddWithValue("?", ComboBoxIDMag.Text)
        objDa = objCmd.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        sqlNote = Principale.TextBox6.Text
        ' Quotes are doubled because this insert is built as literal SQL text rather than with
        ' parameters. TextBox2 and ComboBoxNomeMag get the same treatment inline.
        sqlNote = sqlNote.Replace("'", "''")
        ' Ora is hour:minute without padding, so 9:05 is stored as 9:5. The dates take the current
        ' culture's format when concatenated.
        sqlZero = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & _
                  "','Movimento SPOSTAMENTO merce: " & TextBox2.Text.Replace("'", "''") & _
                  "  Q.tà " & NumericUpDown2.Value & "  Data " & Data & _
                  " Magazzino: ecommerce " & " a Magazzino: " & ComboBoxNomeMag.Text.Replace("'", "''") & "','" & sqlNote & "')"



        objCmd2 = New OleDbCommand(sqlZero, objConnection)
        objDa2 = objCmd2.ExecuteScalar()


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


' The message goes to the user, and one line with the time, error number, Erl and description is
' appended to Error.log in the startup folder.
Errore:
        If Err.Number <> 0 Then

            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name().ToString & vbNewLine & _
                       "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & _
                  DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & _
                  " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name().ToString & _
                  " - Descrizione Tecnica: " & Err.Description & vbNewLine)

            Exit Sub
        End If


    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If PictureBoxCollegamento.BackColor = Color.Red Then
            MsgBox("La Connessione non è attiva!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        If TextBox6.Text = "" Then
            MsgBox("Nessun prodotto selezionato!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ModificaDatiOnline()

    End Sub

    ''' <summary>
    ''' Rewrites the shop product matched by TextBox6 as product_code and
    ''' TextBoxIdentificativoOnLine as product_multibc, then its price rows and category links.
    ''' Quantity, manufacturer and published state keep their stored values. There is no error
    ''' handler, so a failing command propagates out of this method, while Using still disposes the
    ''' connection.
    ''' </summary>
    Private Sub ModificaDatiOnline()

        Dim cmd, cmd0, cmd2, cmd3 As MySqlCommand
        Dim da As MySqlDataAdapter
        Dim reader As MySqlDataReader

        Dim da2, da3 As MySqlDataAdapter

        Dim sql0 As String
        Dim idp As Integer

        Using ds As MySqlConnection = New MySqlConnection("Data Source=" & TextBoxDBHost.Text & ";Database=" & TextBoxDBName.Text & ";User=" & TextBoxDBUser.Text & ";Password=" & TextBoxDBPass.Text & ";Connect Timeout=5;")


        If ds.State = ConnectionState.Closed Then
            ds.Open()
        End If

        ' The prefix from TextBoxIkaShopTab is prepended to every table name, so a prefix xyz_
        ' targets xyz_hikashop_product.
        sql0 = "UPDATE " & TextBoxIkaShopTab.Text & "hikashop_product  SET "
        sql0 = sql0 & "product_alias=@nome,product_page_title=@nome,"
        sql0 = sql0 & "product_name=@nome,product_description=@descrizione,product_meta_description=@descrizione,"
        sql0 = sql0 & "product_sort_price=@prezzo,product_weight=@peso,product_weight_unit=@unita,product_tax_id=@iva" & ""


        sql0 = sql0 & " WHERE product_code=@codice AND product_multibc=@multibc"


        cmd = New MySqlCommand(sql0, ds)
        cmd.Parameters.AddWithValue("@nome", TextBox4.Text)
        cmd.Parameters.AddWithValue("@descrizione", TextBox5.Text)
        ' Scorpora receives NumericUpDown5 and the rate in ComboBox4. Its text has any decimal
        ' comma turned into a dot, so 12,5 is sent as 12.5, and the same value is written to
        ' hikashop_price below.
        cmd.Parameters.AddWithValue("@prezzo", Scorpora(NumericUpDown5.Value, ComboBox4.Text).ToString.Replace(",", "."))
        cmd.Parameters.AddWithValue("@peso", NumericUpDown4.Value.ToString().Replace(",", "."))
        cmd.Parameters.AddWithValue("@unita", ComboBox3.Text)
        ' For example, rate 10 looks up the tax named "IVA 10%" on the already open shop
        ' connection.
        cmd.Parameters.AddWithValue("@iva", RicavaIDtax("IVA " & ComboBox4.Text & "%", ds))
        cmd.Parameters.AddWithValue("@codice", TextBox6.Text)
        cmd.Parameters.AddWithValue("@multibc", TextBoxIdentificativoOnLine.Text)
        da = cmd.ExecuteScalar()


        ' If no row matches code and identifier, the update above changed nothing and the user is
        ' told. Exit Sub then skips the reset and reload, and Using disposes the connection.
        sql0 = "SELECT product_id FROM " & TextBoxIkaShopTab.Text & "hikashop_product WHERE product_code=@codice AND product_multibc=@multibc"
        cmd0 = New MySqlCommand(sql0, ds)
        cmd0.Parameters.AddWithValue("@codice", TextBox6.Text)
        cmd0.Parameters.AddWithValue("@multibc", TextBoxIdentificativoOnLine.Text)
        reader = cmd0.ExecuteReader
        If Not reader.Read() Then
            reader.Close()
            MsgBox("Prodotto non trovato online.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        idp = CInt(reader(0))
        reader.Close()

        ' Only price_product_id is filtered, so every price row of the product gets the new value.
        sql0 = "UPDATE " & TextBoxIkaShopTab.Text & "hikashop_price  SET price_value=@prezzo WHERE price_product_id=" & idp
        cmd2 = New MySqlCommand(sql0, ds)
        cmd2.Parameters.AddWithValue("@prezzo", Scorpora(NumericUpDown5.Value, ComboBox4.Text).ToString.Replace(",", "."))
        da2 = cmd2.ExecuteScalar()

        ' Every category link of the product is moved to the id shown in ComboBoxCategoriaID2.
        sql0 = "UPDATE " & TextBoxIkaShopTab.Text & "hikashop_product_category  SET category_id=@categoria WHERE product_id=" & idp
        cmd3 = New MySqlCommand(sql0, ds)
        cmd3.Parameters.AddWithValue("@categoria", ComboBoxCategoriaID2.Text)
        da3 = cmd3.ExecuteScalar()
        End Using


        ' This runs only after all four shop statements succeed. The form is then cleared and the
        ' online stock reloaded so the grid shows the saved values.
        Label16.Text = "Q.tà : "
        MsgBox("Modifiche salvate.", MsgBoxStyle.Information)

        ResetCampiModifica()
        CaricaMagazzinoOnLine()
    End Sub


    ''' <summary>
    ''' Each combo's SelectedIndex is set to its own SelectionStart value rather than to a fixed
    ''' index.
    ''' </summary>
    Private Sub ResetCampiModifica()

        TextBox6.Text = ""
        TextBox4.Text = ""
        ComboBoxCategoriaNome2.SelectedIndex = ComboBoxCategoriaNome2.SelectionStart
        TextBox5.Text = ""
        ComboBox3.SelectedIndex = ComboBox3.SelectionStart
        ComboBox4.SelectedIndex = ComboBox4.SelectionStart
        NumericUpDown5.Value = 0
        NumericUpDown4.Value = 0
        ' Only this assignment is guarded. Any exception from it, such as an index outside the
        ' item list, is discarded so the rest of the reset still runs.
        Try
            ComboBoxNomeImmagine.SelectedIndex = ComboBoxNomeImmagine.SelectionStart
        Catch ex As Exception
        End Try

        PictureBox1.Image = Nothing
        TextBoxIdentificativoOnLine.Text = ""

    End Sub

    ''' <summary>
    ''' TimeSincro runs after SincronizzaVendite, so Label34 shows when that call returned. The
    ''' stock list is reloaded last.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        If PictureBoxCollegamento.BackColor = Color.Red Then
            MsgBox("La Connessione non è attiva!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        SincronizzaVendite()
        TimeSincro()
        CaricaMagazzinoOnLine()
    End Sub
    ''' <summary>
    ''' Pads each part below 10 with a zero, because assigning 0 to a String stores "0" while larger
    ''' parts get an empty prefix. For example, month 3, day 7 at 9:05:02 shows the year followed by
    ''' /03/07 09:05:02.
    ''' </summary>
    Private Sub TimeSincro()
        Dim Month As String = ""
        Dim Day As String = ""
        Dim Ora As String = ""
        Dim Minuti As String = ""
        Dim Secondi As String = ""

        If DateTime.Today.Month < 10 Then
            Month = 0
        End If
        If DateTime.Today.Day < 10 Then
            Day = 0
        End If
        If DateTime.Now.Hour < 10 Then
            Ora = 0
        End If
        If DateTime.Now.Minute < 10 Then
            Minuti = 0
        End If
        If DateTime.Now.Second < 10 Then
            Secondi = 0
        End If

        Label34.Text = DateTime.Today.Year & "/" & Month & DateTime.Today.Month & "/" & Day & DateTime.Today.Day & " " & Ora & DateTime.Now.Hour & ":" & Minuti & DateTime.Now.Minute & ":" & Secondi & DateTime.Now.Second

    End Sub

    ''' <summary>
    ''' Builds an internal code from the barcode, or the word CODINT when the barcode is empty,
    ''' followed by the highest Merce ID plus one in brackets. For example, barcode ABC with max ID
    ''' 41 gives ABC(42), and an empty table gives ABC(1). Returns Nothing after eleven taken
    ''' candidates or a handled error, which ControlloNuovoProdotto treats as failure.
    ''' </summary>
    Function RicavaCodInt()
        On Error GoTo Errore

        Dim CODINT As String = ""

        Dim objCmd, objCmd2 As OleDbCommand
        Dim objRS, objRS2 As OleDbDataReader

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        ' Controllo che CODINT non sia mai stato usato
        Dim SQL As String = "SELECT Count(*) FROM Merce WHERE CodInt='' and CODBAR<>'" & TextBox2.Text.Replace("'", "''") & "'"

        objCmd = New OleDbCommand(SQL, objConnection)

        objRS = objCmd.ExecuteReader()
        objRS.Read()

        Dim Quantita As Integer = CInt(objRS.Item(0))
        objRS.Close()


        SQL = "SELECT max(ID) FROM Merce WHERE 1"

        objCmd2 = New OleDbCommand(SQL, objConnection)

        objRS2 = objCmd2.ExecuteReader()
        objRS2.Read()

        Dim Codice As Object = objRS2.Item(0)

        objRS2.Close()

        Dim CODBAR As String = TextBox2.Text.Replace("'", "''")
        If CODBAR = "" Then
            CODBAR = "CODINT"
        End If
        Dim Ripeti As Integer = 0

Codice:

        ' Loop target: each pass builds a candidate from Codice and counts existing rows with that
        ' code.
        If Codice.Equals(DBNull.Value) Then
            CODINT = CODBAR & "(1)"
        Else
            CODINT = CODBAR & "(" & Codice + 1 & ")"
        End If

        Dim objCmd3 As OleDbCommand
        Dim objRS3 As OleDbDataReader

        SQL = "SELECT count(CODINT) FROM Merce WHERE CODINT='" & CODINT & "'"

        objCmd3 = New OleDbCommand(SQL, objConnection)

        objRS3 = objCmd3.ExecuteReader()
        objRS3.Read()

        Dim Quantita2 As Object = objRS3.Item(0)

        objRS3.Close()

        ' A count of exactly 1 marks the candidate as taken. Codice then grows by one, Ripeti
        ' counts the attempt, and control returns to the label.
        If Quantita2 = 1 Then
            Codice = Codice + 1
            Ripeti = Ripeti + 1
            If Ripeti > 10 Then
                Exit Function
            End If
            GoTo Codice
        End If

        If Principale.TextBoxAutoCodEstInt.Text = "SI" Then
        End If

        Return CODINT


' Exit Function leaves the return value as Nothing.
Errore:
        If Err.Number <> 0 Then

            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name().ToString & vbNewLine & _
                       "Contattare il Fornitore del Software per segnalare l'errore.")

            IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & _
                  DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & _
                  " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name().ToString & _
                  " - Descrizione Tecnica: " & Err.Description & vbNewLine)


            Exit Function
        End If

    End Function
    ''' <summary>
    ''' Returns the largest Merce ID with the barcode in TextBox2, or DBNull when none exists. It
    ''' neither opens nor closes objConnection, so the caller must already have it open.
    ''' </summary>
    Function RicavaIDdamerce()
        Dim objCmd3 As OleDbCommand
        Dim objRS3 As OleDbDataReader
        Dim Campo As Object

        Dim SQL As String = "SELECT max(ID) FROM Merce WHERE CODBAR='" & TextBox2.Text.Replace("'", "''") & "'"

        objCmd3 = New OleDbCommand(SQL, objConnection)

        objRS3 = objCmd3.ExecuteReader()
        objRS3.Read()

        Campo = objRS3.Item(0)

        objRS3.Close()

        Return Campo

    End Function
    ''' <summary>
    ''' Creates the local records for the product selected in DataGridViewOnline. Returns False when
    ''' Merce already holds its barcode and MultiBC, or when no code could be made. Returns True
    ''' after Merce, Materiale, Movimenti and Table20 rows are inserted. Errors are not handled
    ''' here.
    ''' </summary>
    Function ControlloNuovoProdotto()

        Dim objCmd, objCmd2, objCmd3, objCmd4 As OleDbCommand
        Dim objRS, objRS2, objRS3, objRS4 As OleDbDataReader
        Dim quantita As Integer
        Dim SQL As String
        Dim OrePerc As Integer
        Dim Ritornatore As Boolean = False
        Dim IMMAGINE As String

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' Column 9 of the online row is the value later stored as MultiBC in Merce and Table20.
        SQL = "SELECT Count(*) FROM Merce WHERE CODBAR='" & TextBox2.Text.Replace("'", "''") & "' AND MultiBC='" & DataGridViewOnline.Item(9, DataGridViewOnline.CurrentRow.Index).Value.ToString.Replace("'", "''") & "'"

        objCmd = New OleDbCommand(SQL, objConnection)

        objRS = objCmd.ExecuteReader()
        objRS.Read()


        Quantita = CInt(objRS.Item(0))
        objRS.Close()

        If Quantita > 0 Then
            Ritornatore = False
            GoTo Fine
        End If
        Dim Prezzo As Double
        Dim Nome As String
        Dim CODINT As String
        ' Grid columns 6, 4 and 3 supply the price, the name and IMMAGINE. IMMAGINE is stored in
        ' Campo1, Materiale.Nome and CampoA3, while Merce.Immagine stays empty.
        Prezzo = DataGridViewOnline.Item(6, DataGridViewOnline.CurrentRow.Index).Value
        Nome = DataGridViewOnline.Item(4, DataGridViewOnline.CurrentRow.Index).Value
        IMMAGINE = DataGridViewOnline.Item(3, DataGridViewOnline.CurrentRow.Index).Value
        CODINT = RicavaCodInt()
        If String.IsNullOrEmpty(CODINT) Then
            Ritornatore = False
            GoTo Fine
        End If

        Dim QTA As Integer = NumericUpDown2.Value
        OrePerc = 22

        SQL = "INSERT INTO Merce (CODBAR,CODINT,Campo1,Campo2," & _
                                    "Campo3,Campo4,Campo5,Campo6," & _
                                    "Campo7,Campo8,Campo9,Campo10," & _
                                    "Nota1,Nota2,Nota3,Nota4," & _
                                    "FornitoreNome,FornitoreID,Immagine,MultiBC" & _
                                ") VALUES "
        ' Values follow the 20 listed columns in order: Campo6 gets TextBox1, Campo7 the price,
        ' Nota1 the name, and FornitoreNome and FornitoreID get 'None' and 0. The price is
        ' concatenated in the current culture's number format.
        SQL = SQL & "('" & TextBox2.Text.Replace("'", "''") & "','" & CODINT & "','" & IMMAGINE.ToString.Replace("'", "''") & "','',"
        SQL = SQL & "'','','','" & TextBox1.Text.Replace("'", "''") & "',"
        SQL = SQL & "'" & Prezzo & "','','','',"
        SQL = SQL & "'" & Replace(Nome, "'", "''") & "','','','',"
        SQL = SQL & "'None',0,'','" & DataGridViewOnline.Item(9, DataGridViewOnline.CurrentRow.Index).Value.ToString.Replace("'", "''") & "')"

        objCmd2 = New OleDbCommand(SQL, objConnection)
        Dim objDa, objDa2, objDa3, objDa4 As OleDbDataAdapter

        objDa = objCmd2.ExecuteScalar()

        ' The largest ID with this barcode is taken as the row just inserted, and every insert
        ' below links to it.
        Dim idmerce As Integer = RicavaIDdamerce()

        SQL = "INSERT INTO Materiale (Nome,CodInterno,PrezzoV,PrezzoA," & _
                                    "CodEsterno,Merce,IVAConsigliata) VALUES "
        SQL = SQL & "('" & IMMAGINE.Replace("'", "''") & "','" & CODINT & "','" & Prezzo & "','0',"

        SQL = SQL & "'" & TextBox1.Text.Replace("'", "''") & "'," & idmerce & ",'" & OrePerc & "')"

        objCmd3 = New OleDbCommand(SQL, objConnection)

        objDa2 = objCmd3.ExecuteScalar()


        ' The CARICO movement uses ComboBoxIDMag as both Magazzino1 and Magazzino2 to record the
        ' initial stock.
        SQL = "INSERT INTO Movimenti (Merce,Data,Tipologia,Quantita," & _
                                    "Magazzino1,Magazzino2) VALUES "
        SQL = SQL & "(?,?,'CARICO',?,"

        SQL = SQL & "?,?)"


        objCmd4 = New OleDbCommand(SQL, objConnection)
        objCmd4.Parameters.AddWithValue("?", CStr(idmerce))
        objCmd4.Parameters.AddWithValue("?", Date.Today.Day & "/" & DateTime.Today.Month & "/" & Date.Today.Year)
        objCmd4.Parameters.AddWithValue("?", CStr(QTA))
        objCmd4.Parameters.AddWithValue("?", ComboBoxIDMag.Text)
        objCmd4.Parameters.AddWithValue("?", ComboBoxIDMag.Text)

        objDa3 = objCmd4.ExecuteScalar()


        ' CODICE gets the Merce ID, CampoN1 the quantity and CampoN2 the warehouse. These are the
        ' columns the move code reads and updates per warehouse.
        SQL = "INSERT INTO Table20 (CODICE,CampoA1,CampoA2,CampoA3,CampoA4,CampoA5,CampoA6," & _
                                   "CampoA7,CampoA8,CampoA9,CampoA10,CampoA11," & _
                                   "CampoV1,CampoV2," & _
                                   "Note1,Note2,Note3,Note4,CampoN1,CampoN2,CampoA12,CampoN3,CampoA13,MultiBC) VALUES ("

        SQL = SQL & "'" & idmerce & "','" & TextBox2.Text.Replace("'", "''") & "','" & CODINT & "','" & IMMAGINE.Replace("'", "''") & "','','','',"
        SQL = SQL & "'" & TextBox1.Text.Replace("'", "''") & "','','','','',"
        SQL = SQL & "'0','" & Prezzo & "',"
        ' The single ? is CampoN2, bound to ComboBoxIDMag below. All other values are inline, 24
        ' in total to match the column list.
        SQL = SQL & "'" & Replace(Nome, "'", "''") & "','','','','" & QTA & "',?"
        SQL = SQL & ",'0,00',0,'','" & DataGridViewOnline.Item(9, DataGridViewOnline.CurrentRow.Index).Value.ToString.Replace("'", "''") & "'"
        SQL = SQL & ")"


        objCmd4 = New OleDbCommand(SQL, objConnection)
        objCmd4.Parameters.AddWithValue("?", ComboBoxIDMag.Text)

        objDa4 = objCmd4.ExecuteScalar()


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Ritornatore = True

' Both early exits jump here. The state test stops a second close after the success path has
' already closed the connection.
Fine:
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Return Ritornatore

    End Function


End Class
