' Edits a product of the Merce table found by barcode or internal code, including its identifier
' (MultiBC), which tells apart products sharing one code, its image, and a stock figure computed
' from Movimenti. A search through ricercamerce counts the matches and RiempiIdentificativi lists
' them in the grid. Setting TextBox16 to an identifier, by the grid, the single-match case or a
' rename, fires TextBox16_TextChanged, which loads the row and its stock. Renaming changes MultiBC
' in both Merce and Table20 and then reloads the grid. Except for sincronizza, which uses
' objConnection3, the methods open objConnection when it is closed and close it again before
' returning.
Imports System.Data
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Imports System.IO


Partial Public Class zModMerce
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The connection string is built once, when the form instance is created, from the values in
    ''' Principale's text boxes at that moment; later edits there do not reach this connection.
    ''' </summary>
    Private objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    Private objConnection3 As MySqlConnection
    ''' <summary>
    ''' Becomes part of the table name TAB&lt;IDRete&gt; by string concatenation, since a table name
    ''' cannot be passed as a query parameter.
    ''' </summary>
    Private IDRete As String
    Private NomeLocale As String

    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents TextBoxImg As System.Windows.Forms.TextBox
    Friend WithEvents PictureBoxImg As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Writes the product shown to the TAB&lt;IDRete&gt; table, keyed by barcode, NomeLocale and
    ''' identifier. If a matching row exists, only Desc and Data are updated; otherwise a new row is
    ''' inserted with Qt taken from TextBox13.
    ''' </summary>
    Private Sub sincronizza()
        If objConnection3.State = ConnectionState.Closed Then
            objConnection3.Open()
        End If

        Dim myCommand As MySqlCommand
        Dim myReader As MySqlDataReader
        Dim strSQL As Object
        Dim Qt As Integer

        ' Carica in memoria il numero di magazzini
        Dim numeroMagazzini As Integer

        ' The row count alone picks between UPDATE and INSERT; count(*) always yields one row, so
        ' the single Read is enough.
        strSQL = "SELECT count(*) FROM `TAB" & IDRete & "` WHERE `CodBar`=@CodBar AND `NomeLocale`=@NomeLocale AND `MultiBC`=@MultiBC"
        myCommand = New MySqlCommand(strSQL, objConnection3)
        myCommand.Parameters.AddWithValue("@CodBar", TextBox1.Text)
        myCommand.Parameters.AddWithValue("@NomeLocale", NomeLocale)
        myCommand.Parameters.AddWithValue("@MultiBC", TextBox16.Text)
        myReader = myCommand.ExecuteReader()
        myReader.Read()
        numeroMagazzini = CType(myReader.Item(0), Integer)
        myReader.Close()


        If numeroMagazzini > 0 Then
            '  SE esiste un prodotto con il suo BarCode

            strSQL = "SELECT Qt FROM `TAB" & IDRete & "` WHERE `CodBar`=@CodBar AND `NomeLocale`=@NomeLocale AND `MultiBC`=@MultiBC"
            myCommand = New MySqlCommand(strSQL, objConnection3)
            myCommand.Parameters.AddWithValue("@CodBar", TextBox1.Text)
            myCommand.Parameters.AddWithValue("@NomeLocale", NomeLocale)
            myCommand.Parameters.AddWithValue("@MultiBC", TextBox16.Text)
            myReader = myCommand.ExecuteReader()
            myReader.Read()
            Qt = CType(myReader.Item(0), Integer)
            myReader.Close()

            Dim differenza As Integer
            differenza = Qt - Int(Val(TextBox13.Text))

            ' Aggiorna il prodotto
            strSQL = "UPDATE `TAB" & IDRete & "` SET `Desc`=@Desc, Data=@Data WHERE `CodBar`=@CodBar AND `NomeLocale`=@NomeLocale AND `MultiBC`=@MultiBC"
            Dim sqlCmd2 As New MySqlCommand(strSQL, objConnection3)
            sqlCmd2.Parameters.AddWithValue("@Desc", TextBox3.Text & " ")
            ' Builds the date as year-month-day from the parts' ToString, with no zero padding, so
            ' a month of 3 and day of 5 are written as single digits.
            sqlCmd2.Parameters.AddWithValue("@Data", Date.Today.Year.ToString & "-" & Date.Today.Month.ToString & "-" & Date.Today.Day.ToString)
            sqlCmd2.Parameters.AddWithValue("@CodBar", TextBox1.Text)
            sqlCmd2.Parameters.AddWithValue("@NomeLocale", NomeLocale)
            sqlCmd2.Parameters.AddWithValue("@MultiBC", TextBox16.Text)
            Dim sqlAdp4 As MySqlDataAdapter = sqlCmd2.ExecuteScalar()

        Else

            '   '  SE NON Trova a db lo stesso articolo lo inserisce
            strSQL = "INSERT INTO `TAB" & IDRete & "` (`ID`, `Qt`, `CodBar`, `Desc`, `NomeLocale`, `Data`, `MultiBC`) VALUES "

            strSQL += "(NULL,@Qt,@CodBar,@Desc,@NomeLocale,@Data,@MultiBC);"

            Dim StrCmd7 As New MySqlCommand(strSQL, objConnection3)
            StrCmd7.Parameters.AddWithValue("@Qt", TextBox13.Text)
            StrCmd7.Parameters.AddWithValue("@CodBar", TextBox1.Text)
            StrCmd7.Parameters.AddWithValue("@Desc", TextBox3.Text)
            StrCmd7.Parameters.AddWithValue("@NomeLocale", NomeLocale)
            StrCmd7.Parameters.AddWithValue("@Data", Date.Today.Year.ToString & "-" & Date.Today.Month.ToString & "-" & Date.Today.Day.ToString)
            StrCmd7.Parameters.AddWithValue("@MultiBC", TextBox16.Text)
            Dim adapter7 As MySqlDataAdapter = StrCmd7.ExecuteScalar()
        End If

        ' Closing here keeps the open-if-closed test at the top valid for the next call.
        If objConnection3.State = ConnectionState.Open Then
            objConnection3.Close()
        End If

    End Sub

    '---IMMAGINI----------------------------------

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ricercamerce()
    End Sub

    ''' <summary>
    ''' Marking every key press handled means typing never changes ComboBox4; its text changes only
    ''' through the list or through code such as RiempiCampiDaMerce2.
    ''' </summary>
    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
    End Sub

    Private Sub ButtonImg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonImg.Click
        CaricaImmagine()
    End Sub

    ''' <summary>
    ''' If the dialog is cancelled, nothing changes. If loading fails, the placeholder image from
    ''' ArcImg is shown and TextBoxImg keeps its previous path, so the path is updated only after a
    ''' successful load.
    ''' </summary>
    Private Sub CaricaImmagine()
        OpenFileDialog1.Filter = "File (*.*)|*.*"
        OpenFileDialog1.InitialDirectory = Application.StartupPath
        OpenFileDialog1.Multiselect = False
        If OpenFileDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
            OpenFileDialog1.Dispose()
            Return
        End If
        Try
            PictureBoxImg.Load(OpenFileDialog1.FileName)
            TextBoxImg.Text = OpenFileDialog1.FileName
        Catch ex As Exception
            PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
        End Try
        OpenFileDialog1.Dispose()
    End Sub

    '---IDENTIFICATIVI---------------------------

    Private Sub Button29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button29.Click
        MsgBox("Questa Opzione serve per quei prodotti che, pur avendo lo stesso codice a barre, differiscono per formato, colore o altro." + vbNewLine + _
               "Sarà possibile identificarli tramite il valore assegnato al campo 'Identificativo'.", MsgBoxStyle.MsgBoxHelp)
    End Sub

    ''' <summary>
    ''' ricercamerce ticks this box when more than one product matches, so the identifier panel
    ''' appears automatically in that case.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        If Not CheckBox2.Checked Then
            Panel6.Visible = False
        Else
            Panel6.Visible = True

        End If
    End Sub

    ''' <summary>
    ''' Grid columns are 0 = ID, 1 = barcode, 2 = identifier. TextBox16 is set first, so its
    ''' TextChanged loads the product; TextBox17 then equals it, and its handler recomputes the
    ''' stock instead of zeroing it.
    ''' </summary>
    Private Sub DataGridView1_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        If DataGridView1.ColumnCount > 0 Then
            TextBox16.Text = DataGridView1.Item(2, DataGridView1.CurrentRow.Index).Value
            TextBox17.Text = TextBox16.Text
            TextBox15.Text = DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    ''' <summary>
    ''' After confirmation, renames the identifier and then makes TextBox16 the new value, so the
    ''' reload looks up the renamed row. The grid is then refilled using a fresh count of rows for
    ''' the code.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If MsgBox("Modificare L'identificativo '" & TextBox16.Text & "' in '" & TextBox17.Text & "' per i prodotti con BarCode '" & TextBox1.Text & "'?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

            ModificaIdentificativo()

            TextBox16.Text = TextBox17.Text

            Dim myCommand As MySqlCommand
            Dim myReader As MySqlDataReader
            Dim strSQL As Object
            Dim codicePerRicerca As String
            Dim valorePerRicerca As String

            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            If RadioButton1.Checked Then
                codicePerRicerca = "CODBAR=@Codice "
                valorePerRicerca = TextBox1.Text
            Else
                codicePerRicerca = "CODINT=@Codice"
                valorePerRicerca = TextBox2.Text
            End If

            ' The count must use the same filter as RiempiIdentificativi, because that method
            ' reads exactly this many rows.
            strSQL = "SELECT count(*) FROM Merce WHERE " & codicePerRicerca & ""
            myCommand = New MySqlCommand(strSQL, objConnection)
            myCommand.Parameters.AddWithValue("@Codice", valorePerRicerca)
            myReader = myCommand.ExecuteReader()
            myReader.Read()
            Dim numeroMultiBarCode As Object = myReader.Item(0)
            myReader.Close()

            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

            RiempiIdentificativi(CType(numeroMultiBarCode, Integer))

        End If
    End Sub

    ''' <summary>
    ''' Renames the identifier from TextBox16 to TextBox17 for rows matching the barcode, or
    ''' matching the internal code, in Merce and likewise in Table20 through CampoA1 and CampoA2.
    ''' </summary>
    Private Sub ModificaIdentificativo()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim strSQL As Object

        ' The CODINT<>'' test stops an empty TextBox2 from matching every row with no internal
        ' code. Without it, with an old identifier "A", all such rows carrying "A" would also be
        ' renamed.
        strSQL = "UPDATE Merce SET MultiBC=@Nuovo WHERE (CODBAR=@CodBar AND MultiBC=@Vecchio) OR (CODINT=@CodInt AND CODINT<>'' AND MultiBC=@Vecchio)"
        Dim sqlCmd2 As New MySqlCommand(strSQL, objConnection)
        sqlCmd2.Parameters.AddWithValue("@Nuovo", TextBox17.Text)
        sqlCmd2.Parameters.AddWithValue("@CodBar", TextBox1.Text)
        sqlCmd2.Parameters.AddWithValue("@Vecchio", TextBox16.Text)
        sqlCmd2.Parameters.AddWithValue("@CodInt", TextBox2.Text)
        Dim sqlAdp4 As MySqlDataAdapter = sqlCmd2.ExecuteScalar()

        strSQL = "UPDATE Table20 SET MultiBC=@Nuovo WHERE (CampoA1=@CodBar AND MultiBC=@Vecchio) OR (CampoA2=@CodInt AND CampoA2<>'' AND MultiBC=@Vecchio)"
        Dim sqlCmd22 As New MySqlCommand(strSQL, objConnection)
        sqlCmd22.Parameters.AddWithValue("@Nuovo", TextBox17.Text)
        sqlCmd22.Parameters.AddWithValue("@CodBar", TextBox1.Text)
        sqlCmd22.Parameters.AddWithValue("@Vecchio", TextBox16.Text)
        sqlCmd22.Parameters.AddWithValue("@CodInt", TextBox2.Text)
        Dim sqlAdp42 As MySqlDataAdapter = sqlCmd22.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        MsgBox("Identificativo Modificato", MsgBoxStyle.Information)

    End Sub

    ''' <summary>
    ''' numero must not exceed the rows returned by the query, because each Read is followed by Item
    ''' access without checking whether a row was read.
    ''' </summary>
    Private Sub RiempiIdentificativi(ByVal numero As Integer)
        DataGridView1.Rows.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim myCommand As MySqlCommand
        Dim myReader As MySqlDataReader

        Dim str3 As String = ""
        Dim valore As String = ""
        If RadioButton1.Checked Then
            str3 = "SELECT ID,MultiBC,CODBAR FROM Merce WHERE CODBAR=@Codice"
            valore = TextBox1.Text
        Else
            str3 = "SELECT ID,MultiBC,CODBAR FROM Merce WHERE CODINT=@Codice"
            valore = TextBox2.Text
        End If
        myCommand = New MySqlCommand(str3, objConnection)
        myCommand.Parameters.AddWithValue("@Codice", valore)
        myReader = myCommand.ExecuteReader()

        For i = 0 To numero - 1 Step 1
            myReader.Read()
            DataGridView1.Rows.Add(1)
            ' The reader returns ID, MultiBC, CODBAR, but the grid holds ID, barcode, identifier,
            ' so reader items 1 and 2 are swapped when copied.
            DataGridView1.Item(0, i).Value = myReader.Item(0).ToString()
            DataGridView1.Item(1, i).Value = myReader.Item(2).ToString()
            DataGridView1.Item(2, i).Value = myReader.Item(1).ToString()
        Next i
        myReader.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' With a single product, both identifier boxes are filled at once, which fires
        ' TextBox16_TextChanged and loads the product without a grid click.
        If DataGridView1.RowCount = 1 Then
            TextBox16.Text = DataGridView1.Item(2, 0).Value
            TextBox17.Text = DataGridView1.Item(2, 0).Value
        End If

    End Sub

    ''' <summary>
    ''' Skipping empty text lets ricercamerce clear the box without querying.
    ''' </summary>
    Private Sub TextBox16_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox16.TextChanged
        If TextBox16.Text <> "" Then
            RiempiCampiDaMerce2()
            calcolagiacenza()
        End If
    End Sub

    ''' <summary>
    ''' While the edit box holds a different identifier from the current one, the stock reads 0. For
    ''' example, when ricercamerce clears both boxes, they are equal (""); calcolagiacenza then
    ''' finds TextBox15 empty and leaves TextBox14 blank.
    ''' </summary>
    Private Sub TextBox17_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox17.TextChanged
        If TextBox16.Text <> TextBox17.Text Then
            TextBox14.Text = "0"
        Else
            calcolagiacenza()
        End If

    End Sub

    ''' <summary>
    ''' Only clears the stored path and shows the placeholder; the database is not touched here.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        TextBoxImg.Text = ""
        PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
    End Sub

    ''' <summary>
    ''' The search of Button4, as in ModMerce: the code typed (barcode with RadioButton1, internal
    ''' code with RadioButton2) is looked up in Merce and its identifiers listed. One identifier
    ''' is shown at once (TextBox16_TextChanged); with several, the grid is shown to pick one.
    ''' </summary>
    Private Sub ricercamerce()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim myCommand As New MySqlCommand("SELECT count(*) FROM Merce WHERE " & If(RadioButton1.Checked, "CODBAR=@Codice", "CODINT=@Codice"), objConnection)
        myCommand.Parameters.AddWithValue("@Codice", If(RadioButton1.Checked, TextBox1.Text, TextBox2.Text))
        Dim trovati As Integer = myCommand.ExecuteScalar()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' Clearing first ensures that the identifier RiempiIdentificativi sets differs from the
        ' current text, so TextChanged fires even when the same product is searched again.
        TextBox15.Text = ""
        TextBox16.Text = ""
        TextBox17.Text = ""
        CheckBox2.Checked = (trovati > 1)
        If trovati = 0 Then
            DataGridView1.Rows.Clear()
            MsgBox("Nessun prodotto trovato.", MsgBoxStyle.Information)
        Else
            RiempiIdentificativi(trovati)
        End If
    End Sub

    ''' <summary>
    ''' Shows the Merce row of the code and the identifier in TextBox16: its ID (TextBox15),
    ''' codes, description, VAT and image.
    ''' </summary>
    Private Sub RiempiCampiDaMerce2()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' Columns are read by position from SELECT *: 0 ID, 1 barcode, 2 internal code, 3
        ' description, 19 image path. This depends on the column order of Merce.
        Dim myCommand As New MySqlCommand("SELECT * FROM Merce WHERE " & If(RadioButton1.Checked, "CODBAR=@Codice", "CODINT=@Codice") & " AND MultiBC=@MultiBC", objConnection)
        myCommand.Parameters.AddWithValue("@Codice", If(RadioButton1.Checked, TextBox1.Text, TextBox2.Text))
        myCommand.Parameters.AddWithValue("@MultiBC", TextBox16.Text)
        Dim myReader As MySqlDataReader = myCommand.ExecuteReader()
        ' When no row matches, the fields keep their previous values.
        If myReader.Read() Then
            TextBox15.Text = myReader.Item(0).ToString()
            TextBox1.Text = myReader.Item(1).ToString()
            TextBox2.Text = myReader.Item(2).ToString()
            TextBox3.Text = myReader.Item(3).ToString()
            TextBoxImg.Text = myReader.Item(19).ToString()
            If TextBoxImg.Text <> "" And File.Exists(TextBoxImg.Text) Then
                PictureBoxImg.Load(TextBoxImg.Text)
            Else
                PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
            End If
            ' The reader is closed before the VAT query because the connection cannot run another
            ' command while a reader is open on it.
            myReader.Close()
            Dim ivaCommand As New MySqlCommand("SELECT IVAConsigliata FROM Materiale WHERE Merce=@Merce", objConnection)
            ivaCommand.Parameters.AddWithValue("@Merce", TextBox15.Text)
            ' Convert.ToString turns a missing or DBNull result into an empty string, so a product
            ' without a Materiale row shows an empty VAT box.
            ComboBox4.Text = Convert.ToString(ivaCommand.ExecuteScalar())
        Else
            myReader.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Stock of the product shown (TextBox15) over all warehouses: loads minus sales. The form
    ''' has no warehouse choice, and moves between warehouses cancel out.
    ''' </summary>
    Private Sub calcolagiacenza()
        TextBox14.Text = ""
        If TextBox15.Text = "" Then Exit Sub
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' CARICO rows add and SCARICO rows subtract, while any other type counts 0. For example,
        ' loads of 10 and 4 and a sale of 3 give 11.
        Dim myCommand As New MySqlCommand("SELECT SUM(CASE Tipologia WHEN 'CARICO' THEN Quantita WHEN 'SCARICO' THEN -Quantita ELSE 0 END) FROM Movimenti WHERE Merce=@Merce", objConnection)
        myCommand.Parameters.AddWithValue("@Merce", TextBox15.Text)
        Dim giacenza As Object = myCommand.ExecuteScalar()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' SUM over no rows returns NULL, which is shown as 0.
        If IsDBNull(giacenza) Then giacenza = 0
        TextBox14.Text = giacenza
    End Sub
End Class
