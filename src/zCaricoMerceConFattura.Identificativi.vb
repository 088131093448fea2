' Lets the user change the MultiBC identifier of products found by barcode (TextBox1) or by
' internal code (TextBox2), as RadioButton1 selects, and loads the product fields for the
' identifier in TextBox35. Button11 asks for confirmation and runs ModificaIdentificativo to
' update Merce and Table20. It then copies the new identifier into TextBox35, counts the matching
' rows and refills DataGridView2 through RiempiIdentificativi. Any write to TextBox35 that changes
' its text fires its TextChanged handler, which loads the first matching Merce row and its
' Materiale IVA into the form. Each database method shares objConnection, opening it if closed and
' closing it when done, so the calls run one after another on that single connection.
Imports MySql.Data.MySqlClient
Partial Public Class zCaricoMerceConFattura
    Inherits System.Windows.Forms.Form

#Region "Local"
    ''' <summary>
    ''' numero must be the count(*) of rows for the same filter, because the loop reads exactly that
    ''' many rows from the reader.
    ''' </summary>
    Private Sub RiempiIdentificativi(ByVal numero As Integer)
        Me.DataGridView2.Rows.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim objCommand As MySqlCommand
        Dim objReader As MySqlDataReader
        Dim sqlstring As String = ""
        Dim codice As String
        ' Only the filter column changes with the radio choice; the code value always goes in as
        ' the @codice parameter.
        If (Me.RadioButton1.Checked = True) Then
            sqlstring = "SELECT ID,MultiBC,CODBAR FROM Merce WHERE CODBAR=@codice"
            codice = Me.TextBox1.Text
        Else
            sqlstring = "SELECT ID,MultiBC,CODBAR FROM Merce WHERE CODINT=@codice"
            codice = Me.TextBox2.Text
        End If
        objCommand = New MySqlCommand(sqlstring, objConnection)
        objCommand.Parameters.AddWithValue("@codice", codice)
        objReader = objCommand.ExecuteReader()
        For I As Integer = 0 To numero - 1
            objReader.Read()
            Me.DataGridView2.Rows.Add(1)
            ' The reader columns follow the SELECT order ID, MultiBC, CODBAR, while the grid shows
            ' ID, CODBAR, MultiBC, hence reader indexes 0, 2, 1.
            Me.DataGridView2.Item(0, I).Value = [objReader].Item(0).ToString()                      'ID
            Me.DataGridView2.Item(1, I).Value = [objReader].Item(2).ToString()                      'CODBAR
            Me.DataGridView2.Item(2, I).Value = [objReader].Item(1).ToString()                      'MultiBC
        Next I
        objReader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' With a single match, its MultiBC becomes both the old identifier (TextBox35) and the new
        ' one (TextBox33), and the TextBox35 change reloads the product fields.
        If Me.DataGridView2.RowCount = 1 Then
            Me.TextBox35.Text = Me.DataGridView2.Item(2, 0).Value
            Me.TextBox33.Text = Me.DataGridView2.Item(2, 0).Value
        End If

    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        If MsgBox("Modificare L'identificativo '" + Me.TextBox35.Text + "' in '" + Me.TextBox33.Text + "' per i prodotti con BarCode '" + Me.TextBox1.Text + "'?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' ModificaIdentificativo reads TextBox35 as the old value, so it has to run before
            ' TextBox35 is overwritten with the new one.
            ModificaIdentificativo()
            ' This assignment fires TextBox35_TextChanged, which reloads the form for the product
            ' under its new identifier.
            Me.TextBox35.Text = Me.TextBox33.Text
            Dim objCommand As MySqlCommand
            Dim objReader As MySqlDataReader
            'Verifica quanti altri prodotti ci sono con lo stesso identificativo
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            Dim ris
            Dim sqlstring = ""
            Dim where As String = ""
            Dim codice As String
            If Me.RadioButton1.Checked = True Then
                where = "CODBAR=@codice "
                codice = Me.TextBox1.Text
            Else
                where = "CODINT=@codice"
                codice = Me.TextBox2.Text
            End If
            ' The count uses the same filter as RiempiIdentificativi, so the number passed as
            ' numero matches the rows its reader returns.
            sqlstring = "SELECT count(*) FROM Merce WHERE " + where
            objCommand = New MySqlCommand(sqlstring, objConnection)
            objCommand.Parameters.AddWithValue("@codice", codice)
            objReader = objCommand.ExecuteReader()
            objReader.Read()
            ris = objReader.Item(0)
            objReader.Close()
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            ' ris is untyped, so the count is converted to Integer when passed as numero.
            RiempiIdentificativi(ris)
        End If
    End Sub
    ''' <summary>
    ''' Unlike the other methods, both the barcode and the internal code are matched here regardless
    ''' of RadioButton1, and only rows still holding the old MultiBC (TextBox35) are changed to the
    ''' new one (TextBox33).
    ''' </summary>
    Private Sub ModificaIdentificativo()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim cmd As MySqlCommand
        Dim Modificato As MySqlDataAdapter
        Dim cmd2 As MySqlCommand
        Dim Modificato2 As MySqlDataAdapter
        Dim sqlstring
        ' Rows match by barcode or by internal code; CODBAR<>'' and CODINT<>'' keep an empty code
        ' from matching every product that has none.
        sqlstring = "UPDATE Merce SET MultiBC=@nuovo WHERE (CODBAR=@codbar AND CODBAR<>'' AND MultiBC=@vecchio) OR (CODINT=@codint AND CODINT<>'' AND MultiBC=@vecchio)"
        cmd = New MySqlCommand(sqlstring, objConnection)
        cmd.Parameters.AddWithValue("@nuovo", Me.TextBox33.Text)
        cmd.Parameters.AddWithValue("@codbar", Me.TextBox1.Text)
        cmd.Parameters.AddWithValue("@vecchio", Me.TextBox35.Text)
        cmd.Parameters.AddWithValue("@codint", Me.TextBox2.Text)
        Modificato = cmd.ExecuteScalar
        ' Table20 gets the same rename, with CampoA1 and CampoA2 matched like CODBAR and CODINT,
        ' so both tables keep the same identifier; parameters bind by name, so the order of the
        ' AddWithValue calls does not matter.
        sqlstring = "UPDATE Table20 SET MultiBC=@nuovo WHERE (CampoA1=@codbar AND CampoA1<>'' AND MultiBC=@vecchio) OR (CampoA2=@codint AND CampoA2<>'' AND MultiBC=@vecchio)"
        cmd2 = New MySqlCommand(sqlstring, objConnection)
        cmd2.Parameters.AddWithValue("@nuovo", Me.TextBox33.Text)
        cmd2.Parameters.AddWithValue("@codbar", Me.TextBox1.Text)
        cmd2.Parameters.AddWithValue("@codint", Me.TextBox2.Text)
        cmd2.Parameters.AddWithValue("@vecchio", Me.TextBox35.Text)
        Modificato2 = cmd2.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        MsgBox("Identificativo Modificato", MsgBoxStyle.Information)
    End Sub
    Private Sub TextBox35_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox35.TextChanged
        ' An empty identifier is skipped so that clearing the box runs no query.
        If TextBox35.Text <> "" Then
            Riempicampidamerce2()
            calcolagiacenza()
        End If
    End Sub
    Private Sub Riempicampidamerce2()
        ' Any runtime error jumps to the Err_ block at the end, which closes the connection, shows
        ' a message and logs the error.
        On Error GoTo Err_
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim objCommand As MySqlCommand
        Dim objCommand2 As MySqlCommand
        Dim objCommand3 As MySqlCommand
        Dim objReader As MySqlDataReader
        Dim objReader2 As MySqlDataReader
        Dim objReader3 As MySqlDataReader
        Dim where As String
        Dim codice As String
        If Me.RadioButton1.Checked = True Then
            where = "CODBAR=@codice AND MultiBC=@multibc"
            codice = Me.TextBox1.Text
        Else
            where = "CODINT=@codice AND MultiBC=@multibc"
            codice = Me.TextBox2.Text
        End If
        Dim sqlstring As String = "SELECT count(*) FROM Merce WHERE " + where
        objCommand = New MySqlCommand(sqlstring, objConnection)
        objCommand.Parameters.AddWithValue("@codice", codice)
        objCommand.Parameters.AddWithValue("@multibc", Me.TextBox35.Text)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        Dim ris = objReader.Item(0)
        objReader.Close()
        ' Counting first means the row read below only runs when at least one row matches;
        ' otherwise canc2 is called.
        If ris > 0 Then
            sqlstring = "SELECT * FROM Merce WHERE " + where
            objCommand2 = New MySqlCommand(sqlstring, objConnection)
            objCommand2.Parameters.AddWithValue("@codice", codice)
            objCommand2.Parameters.AddWithValue("@multibc", Me.TextBox35.Text)
            objReader2 = objCommand2.ExecuteReader()
            ' When several products match, only the first row read is shown.
            objReader2.Read()
            ' Indexes follow the column order that SELECT * returns from Merce, so changing that
            ' table's column order shifts every field.
            Me.TextBox1.Text = [objReader2].Item(1).ToString()     'CODBAR
            Me.TextBox2.Text = [objReader2].Item(2).ToString()     'CODINT
            Me.TextBox3.Text = [objReader2].Item(3).ToString()     'Descrizione
            Me.TextBox4.Text = [objReader2].Item(4).ToString()     'MultiBC
            Me.TextBox5.Text = [objReader2].Item(5).ToString()     'NImb(0)
            Me.TextBox6.Text = [objReader2].Item(6).ToString()     'NImb(1)
            Me.TextBox7.Text = [objReader2].Item(7).ToString()     'NInter
            Me.TextBox8.Text = [objReader2].Item(8).ToString()     'NPz
            Me.TextBox9.Text = [objReader2].Item(9).ToString()     'Pezzi Imb
            Me.TextBox10.Text = [objReader2].Item(10).ToString()   'Num Interni
            Me.TextBox11.Text = [objReader2].Item(11).ToString()   'ScoInt
            Me.TextBox12.Text = [objReader2].Item(12).ToString()   'Scorta
            Me.TextBoxImg.Text = [objReader2].Item(19).ToString()
            ' An empty path or a file that does not exist shows the placeholder image from ArcImg
            ' instead.
            If TextBoxImg.Text <> "" Then
                If IO.File.Exists(TextBoxImg.Text) Then
                    PictureBoxImg.Load(TextBoxImg.Text)
                Else
                    PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
                End If
            Else
                PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
            End If
            ' Resetting to -1 first means a stored value that is not in the list leaves the combo
            ' empty, and the fallback below then writes that value as free text.
            Me.ComboBox2.SelectedIndex = -1
            Me.ComboBox2.SelectedItem = [objReader2].Item(17).ToString() 'SelectPrezzo   " IMPO A,PUA,PUB,PUC,PUD,PVR,CMCU,SCOA,SCOB,SCOC,SCOD,Promo,fCMPP"
            If Me.ComboBox2.Text = "" Then
                Me.ComboBox2.Text = [objReader2].Item(17).ToString()
            End If
            ' The four columns are joined as text with no separator between them.
            Me.TextBox26.Text = [objReader2].Item(13).ToString() + [objReader2].Item(14).ToString() + [objReader2].Item(15).ToString() + [objReader2].Item(16).ToString() 'DataScad
            ' The ID is saved before closing objReader2, because the reader must be closed before
            ' objCommand3 can run on the same connection.
            Dim idMerce As String = [objReader2].Item(0).ToString()
            objReader2.Close()
            sqlstring = "SELECT IVAConsigliata FROM Materiale WHERE Merce=@merce"
            objCommand3 = New MySqlCommand(sqlstring, objConnection)
            objCommand3.Parameters.AddWithValue("@merce", idMerce)
            objReader3 = objCommand3.ExecuteReader()
            objReader3.Read()
            Me.ComboBox8.Text = [objReader3].Item(0).ToString()     'IVA
            objReader3.Close()
        Else
            canc2()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' The normal path also falls through to this label, but Err.Number is then 0, so nothing is shown
' or logged.
Err_:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & _
                      "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Each error adds one line to Error.log in the startup folder, giving day/month/year,
            ' hour:minute, the error number, Erl, the form name and the description.
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number.ToString & " Line:" & Err.Erl.ToString & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub
    Private Sub TextBox33_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox33.TextChanged
        ' While the new identifier differs from the current one, the stock field (TextBox14) shows
        ' 0; when they match, the stock is recalculated.
        If TextBox33.Text <> TextBox35.Text Then
            Me.TextBox14.Text = "0"          'giacenza
        Else
            calcolagiacenza()
        End If
    End Sub
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        ' Only the image path and the picture on the form are cleared; no database row is changed
        ' here.
        TextBoxImg.Text = ""
        PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
    End Sub
#End Region
End Class
