' Handles the reversal (storno) of a sold line and the product lookup on the sales form. A
' right-click on DataGridView1 leads to movimento2. That routine writes a CARICO movement for the
' current row, optionally adds its quantity back into Table20 through CALCOLASTATICOSTORNO, logs
' the operation and only then removes the row; both routines read DataGridView1.CurrentRow, so the
' removal has to stay last. The lookup path, riempicampidamerce3, counts Merce rows for a barcode
' or internal code and, through RiempiIdentificativi, lists the matching products in
' DataGridView2, whose identifier column drives TextBox22 and its handler. These routines share
' objConnection: each opens it if it is closed and closes it when done, so a caller reopens it
' after calling another routine.
Imports MySql.Data.MySqlClient
Imports System.IO
Partial Public Class zVendita
    Inherits System.Windows.Forms.Form

    Private Sub DataGridView1_CellContentClick_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub
    ''' <summary>
    ''' With CheckBox2 checked, any click on the grid sends focus back to TextBox1, so the next code
    ''' can be typed there without clicking the box first.
    ''' </summary>
    Private Sub DataGridView1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGridView1.Click
        If CheckBox2.Checked = True Then
            TextBox1.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Sets the form field VenditaOK to 0 and shows Label15 when the whole part of TextBox13
    ''' exceeds that of TextBox14; otherwise it sets VenditaOK to 1 and hides the label. It runs
    ''' only when TextBox14 changes, so editing TextBox13 alone leaves the flag as it was.
    ''' </summary>
    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        ' a and b are untyped, so Int converts the text at run time with late binding.
        Dim a, b
        a = TextBox13.Text
        b = TextBox14.Text
        If Not IsNumeric(TextBox13.Text) Then
            a = "0"
        End If
        If Not IsNumeric(TextBox14.Text) Then
            b = "0"
        End If
        ' Int keeps only the whole part, so a total of 12.80 and a payment of 12.30 both compare
        ' as 12 and the sale is allowed. Empty or non-numeric boxes count as 0.
        If Int(a) > Int(b) Then
            Label15.Visible = True
            VenditaOK = 0
        Else
            Label15.Visible = False
            VenditaOK = 1
        End If
        If CheckBox2.Checked = True Then
            TextBox1.Focus()
        End If
    End Sub

    Private Sub DataGridView1_MouseDown1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        ' Only a right-click on a grid that has rows asks for confirmation. The row reversed is
        ' DataGridView1.CurrentRow, and its column 1 is shown as the description.
        If e.Button = Windows.Forms.MouseButtons.Right And DataGridView1.Rows.Count > 0 Then
            If MsgBox("Stornare la riga selezionata? " & vbCrLf & "Descrizione: " & DataGridView1.CurrentRow.Cells(1).Value, vbYesNo) = vbYes Then
                movimento2()
                MsgBox("Merce Stornata.")
            End If
        Else
        End If
    End Sub
    ''' <summary>
    ''' Reverses the current row of DataGridView1 as a stock load: it inserts a CARICO movement with
    ''' the row's article (column 0) and quantity (column 2), updates Table20 when controlloDUE_ZERO
    ''' is 1, writes an Operazioni log entry and removes the row. Any error jumps to Errore and
    ''' skips every later step, so a failure in the log insert, for example, leaves the movement
    ''' written but the row still in the grid.
    ''' </summary>
    Private Sub movimento2()
        On Error GoTo Errore

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim LVCod As Integer

        Dim objCommand As MySqlCommand
        Dim objCommand2 As MySqlCommand
        Dim DataToInsert As DateTime
        Dim objAdapter As MySqlDataAdapter
        Dim SQLString As String
        Dim objReader As MySqlDataReader
        Dim NewMovimento As Integer
        ' Column 0 holds the article ID; a value that cannot become an Integer raises an error
        ' before anything is written.
        LVCod = DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(0).Value
        ' There is no WHERE or ORDER BY, so the ID used is whichever Magazzino row the server
        ' returns first. An empty table makes Read return False and Item raise an error, which
        ' ends the method before the insert.
        SQLString = "SELECT ID FROM Magazzino"
        objCommand2 = New MySqlCommand(SQLString, objConnection)
        objReader = objCommand2.ExecuteReader()
        objReader.Read()
        NewMovimento = objReader.Item(0)
        objReader.Close()
        DataToInsert = Today.Date
        ' Only the quantity is a parameter; the article ID, the date from Principale.DataMySql and
        ' the warehouse ID are concatenated. The same warehouse goes into both Magazzino1 and
        ' Magazzino2.
        SQLString = "INSERT INTO Movimenti (Merce,Data,Tipologia,Quantita,Magazzino1,Magazzino2) VALUES ('" &
            LVCod & "','" &
            Principale.DataMySql(DataToInsert, "D") & "','" &
            "CARICO" & "',@quantita,'" &
            NewMovimento &
      "','" & NewMovimento &
        "')"

        objCommand = New MySqlCommand(SQLString, objConnection)
        ' Column 2 is passed as text, so the server converts it to the type of the Quantita
        ' column.
        objCommand.Parameters.AddWithValue("@quantita", Convert.ToString(DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(2).Value))
        ' ExecuteScalar runs the insert; its result, Nothing for an INSERT, is not used.
        objAdapter = objCommand.ExecuteScalar

        ' Closed here because CALCOLASTATICOSTORNO opens the connection itself and closes it
        ' before returning, and the log step below reopens it.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' Runs before the row is removed, since CALCOLASTATICOSTORNO reads the article and
        ' quantity from DataGridView1.CurrentRow. Errors raised inside it come back to Errore
        ' here, which skips the log and the removal.
        If controlloDUE_ZERO = 1 Then
            CALCOLASTATICOSTORNO()
        End If

        'LOG
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim operationText As String
        operationText = Principale.TextBox6.Text
        ' The time is rebuilt from hour and minute only, so at 9:05 the text is "9:5", which CDate
        ' reads as 09:05 with the seconds dropped. The log text and the user are passed as
        ' parameters.
        SQLString = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Principale.DataMySql(Now.Date, "D") & "','" & Principale.DataMySql(CDate(Now.Hour & ":" & Now.Minute), "") & "',@testo,@utente)"
        objCommand = New MySqlCommand(SQLString, objConnection)
        ' Built from the row's description (column 1) and quantity (column 2), the movement date,
        ' ComboBox1 and TextBox2/TextBox3, so it must run before RemoveAt.
        objCommand.Parameters.AddWithValue("@testo", "Movimento STORNO merce: " & DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(1).Value & "  Q.tà " & DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(2).Value & "  Data " & DataToInsert & " Magazzino: " & ComboBox1.Text & " Dipendente: " & TextBox2.Text & " " & TextBox3.Text)
        objCommand.Parameters.AddWithValue("@utente", operationText)
        objAdapter = objCommand.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' Removal is the last step, so every read of CurrentRow above sees the reversed row.
        ' Afterwards the grid moves CurrentRow to another row, or to none.
        DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)


' Also reached on the normal path. Comparing Err.Number with Nothing compares it with 0, so only a
' real error shows the message and writes a line to Error.log in the application folder.
Errore:
        If Err.Number <> Nothing Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sFileName As String = Application.StartupPath & "\Error.log"
            ' The line holds day/month/year and hour:minute without zero padding, then the error
            ' number, Erl, the form name and Err.Description. AppendAllText creates the file if it
            ' does not exist.
            File.AppendAllText(sFileName, DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else


        End If
    End Sub
    ''' <summary>
    ''' Adds the reversed quantity back into the Table20 row whose CampoN2 is 1, looking first by
    ''' barcode in CampoA1 and then by internal code in CampoA2; when neither exists it inserts a
    ''' new row from the form's fields. For example, a row with CampoN1 10 and a reversed quantity
    ''' of 3 ends with CampoN1 13. The method has no On Error of its own.
    ''' </summary>
    Private Sub CALCOLASTATICOSTORNO()
        Dim campoNumerico As String
        Dim varNumericoStorico As Integer
        Dim EsisteTAB20 As Integer
        Dim CODART As Integer
        Dim CODBAR As String
        Dim CODINT As String
        Dim objReader As MySqlDataReader
        Dim objReader2 As MySqlDataReader
        Dim objCommand As MySqlCommand
        Dim objCommand2 As MySqlCommand
        Dim objAdapter2 As MySqlDataAdapter
        Dim objCommand3 As MySqlCommand
        Dim objAdapter3 As MySqlDataAdapter
        Dim objCommand4 As MySqlCommand
        Dim objCommand5 As MySqlCommand
        Dim objAdapter5 As MySqlDataAdapter
        Dim strSQL As String
        ' Five slots, of which only 0 to 3 are read. Nothing assigns them, so each note parameter
        ' below falls back to an empty string through If(x, "").
        Dim DescrStatistica(4) As String


        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        CODART = DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value
        campoNumerico = DataGridView1.Item(2, DataGridView1.CurrentRow.Index).Value
        ' Fixed at 1, so every lookup, update and insert in this method works on the Table20 rows
        ' with CampoN2 = 1.
        varNumericoStorico = 1

        ' The article ID comes from column 0 and is concatenated into the query. If no Merce row
        ' matches, Read returns False and Item raises an error.
        strSQL = "SELECT CODBAR,CODINT FROM Merce WHERE ID=" & CODART
        objCommand4 = New MySqlCommand(strSQL, objConnection)
        objReader2 = objCommand4.ExecuteReader()
        objReader2.Read()
        CODBAR = objReader2.Item(0).ToString
        CODINT = objReader2.Item(1).ToString
        objReader2.Close()

        ' The barcode is tried first; the internal-code search below runs only when no row matches
        ' the barcode.
        strSQL = "SELECT Count(*) FROM Table20 WHERE CampoA1=@codbar AND CampoN2=" & varNumericoStorico & ""
        objCommand = New MySqlCommand(strSQL, objConnection)
        objCommand.Parameters.AddWithValue("@codbar", CODBAR)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        EsisteTAB20 = objReader.Item(0)
        objReader.Close()
        If EsisteTAB20 > 0 Then
            ' Adds to the stored value instead of overwriting it, so every matching row with
            ' CampoN2 = 1 grows by the quantity, which is passed as the cell's text.
            strSQL = "UPDATE Table20 SET CampoN1=CampoN1+@quantita WHERE CampoA1=@codbar AND CampoN2=" & varNumericoStorico & ""
            objCommand2 = New MySqlCommand(strSQL, objConnection)
            objCommand2.Parameters.AddWithValue("@quantita", campoNumerico)
            objCommand2.Parameters.AddWithValue("@codbar", CODBAR)
            objAdapter2 = objCommand2.ExecuteScalar()
        Else
            EsisteTAB20 = 0
            strSQL = "SELECT Count(*) FROM Table20 WHERE CampoA2=@codint AND CampoN2=" & varNumericoStorico & ""
            objCommand = New MySqlCommand(strSQL, objConnection)
            objCommand.Parameters.AddWithValue("@codint", CODINT)
            objReader = objCommand.ExecuteReader()
            objReader.Read()
            EsisteTAB20 = objReader.Item(0)
            objReader.Close()
            If EsisteTAB20 > 0 Then
                strSQL = "UPDATE Table20 SET CampoN1=CampoN1+@quantita WHERE CampoA2=@codint AND CampoN2=" & varNumericoStorico & ""
                objCommand3 = New MySqlCommand(strSQL, objConnection)
                objCommand3.Parameters.AddWithValue("@quantita", campoNumerico)
                objCommand3.Parameters.AddWithValue("@codint", CODINT)
                objAdapter3 = objCommand3.ExecuteScalar()
            Else
                ' CODICE takes the article ID. CampoA3 to CampoA11, CampoV1 and CampoV2 are copied
                ' from the form's text boxes and ComboBox2, and CampoN1 starts at the reversed
                ' quantity.
                strSQL = "INSERT INTO Table20 (CODICE,CampoA1,CampoA2,CampoA3,CampoA4,CampoA5,CampoA6," & _
                "CampoA7,CampoA8,CampoA9,CampoA10,CampoA11," & _
                "CampoV1,CampoV2," & _
                "Note1,Note2,Note3,Note4,CampoN1,CampoN2) VALUES (" & _
                "'" & CODART & "'," & _
                "@campoA1,@campoA2,@campoA3,@campoA4,@campoA5,@campoA6," & _
                "@campoA7,@campoA8,@campoA9,@campoA10,@campoA11," & _
                "@campoV1,@campoV2,"

                strSQL = strSQL & "@note1,@note2,@note3,@note4,@campoN1," & varNumericoStorico & ""
                strSQL = strSQL & ")"

                objCommand5 = New MySqlCommand(strSQL, objConnection)
                objCommand5.Parameters.AddWithValue("@campoA1", CODBAR)
                objCommand5.Parameters.AddWithValue("@campoA2", CODINT)
                objCommand5.Parameters.AddWithValue("@campoA3", TextBox3.Text)
                objCommand5.Parameters.AddWithValue("@campoA4", TextBox5.Text)
                objCommand5.Parameters.AddWithValue("@campoA5", TextBox6.Text)
                objCommand5.Parameters.AddWithValue("@campoA6", TextBox7.Text)
                objCommand5.Parameters.AddWithValue("@campoA7", TextBox8.Text)
                objCommand5.Parameters.AddWithValue("@campoA8", TextBox10.Text)
                objCommand5.Parameters.AddWithValue("@campoA9", TextBox11.Text)
                objCommand5.Parameters.AddWithValue("@campoA10", TextBox12.Text)
                objCommand5.Parameters.AddWithValue("@campoA11", ComboBox2.Text)
                objCommand5.Parameters.AddWithValue("@campoV1", TextBox4.Text)
                objCommand5.Parameters.AddWithValue("@campoV2", TextBox9.Text)
                objCommand5.Parameters.AddWithValue("@note1", If(DescrStatistica(0), ""))
                objCommand5.Parameters.AddWithValue("@note2", If(DescrStatistica(1), ""))
                objCommand5.Parameters.AddWithValue("@note3", If(DescrStatistica(2), ""))
                objCommand5.Parameters.AddWithValue("@note4", If(DescrStatistica(3), ""))
                objCommand5.Parameters.AddWithValue("@campoN1", campoNumerico)
                objAdapter5 = objCommand5.ExecuteScalar()
            End If
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

Errore:
        If Err.Number <> Nothing Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sFileName As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(sFileName, DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub
    ''' <summary>
    ''' TextBox21 shows TextBox20 minus TextBox16, rounded to two decimals; dividing by 100 and
    ''' multiplying by 100 cancel out, so 15.5 and 12.3 give 3.2. Only TextBox20 is checked with
    ''' IsNumeric, so TextBox16 must hold a number for the conversion to succeed.
    ''' </summary>
    Private Sub TextBox20_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox20.TextChanged
        If IsNumeric(TextBox20.Text) Then
            TextBox21.Text = Math.Round((((TextBox20.Text * 1) - (TextBox16.Text * 1)) / (100)) * 100, 2)
        End If
    End Sub


    Private Sub Button29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button29.Click
        MsgBox("Questa Opzione serve per quei prodotti che, pur avendo lo stesso codice a barre, differiscono per formato, colore o altro." & vbCrLf & _
                "Sarà possibile identificarli tramite il valore assegnato al campo 'Identificativo'.", MsgBoxStyle.MsgBoxHelp)
    End Sub
    ''' <summary>
    ''' Runs when a DataGridView2 click or RiempiIdentificativi puts an identifier into TextBox22.
    ''' provabottone runs every time; the field refresh and calcolagiacenza run only for a non-empty
    ''' value.
    ''' </summary>
    Private Sub TextBox22_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox22.TextChanged

        Call provabottone()
        If TextBox22.Text <> "" Then
            Call RiempiCampiDaMerce4()
            Call calcolagiacenza()
        End If
    End Sub
    Private Sub DataGridView2_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellClick
        If DataGridView2.ColumnCount > 0 Then
            ' Copies column 2, which RiempiIdentificativi fills with MultiBC, from
            ' DataGridView2.CurrentRow rather than from e.RowIndex. The assignment fires
            ' TextBox22_TextChanged.
            TextBox22.Text = DataGridView2.Item(2, DataGridView2.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub DataGridView2_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellContentClick

    End Sub
    Private Sub CheckBox3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        ' Panel6 follows the box; riempicampidamerce3 checks the box when more than one product
        ' shares the code and clears it when exactly one does.
        If CheckBox3.Checked = False Then
            Panel6.Visible = False
        Else
            Panel6.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Looks up a product by barcode (RadioButton1, TextBox1) or by internal code (TextBox2) and
    ''' counts the matches. It then fills the form from the Merce row: directly when one row
    ''' matches, or from the row whose MultiBC equals the current DataGridView2 identifier when
    ''' several do. A count of zero leaves every field as it was.
    ''' </summary>
    Private Sub riempicampidamerce3()
        Dim objCommand As MySqlCommand
        Dim objCommand2 As MySqlCommand
        Dim objReader As MySqlDataReader
        Dim SQLStr As String
        Dim SQLwhere As String
        Dim codice As String
        Dim numresult As Integer
        Dim objReader2 As MySqlDataReader
        Dim objCommand3 As MySqlCommand
        Dim objReader3 As MySqlDataReader

        On Error GoTo Errore
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        If RadioButton1.Checked = True Then
            SQLwhere = "CODBAR=@codice"
            codice = TextBox1.Text
        Else
            SQLwhere = "CODINT=@codice"
            codice = TextBox2.Text
        End If

        SQLStr = "SELECT count(*) FROM Merce WHERE " & SQLwhere
        objCommand = New MySqlCommand(SQLStr, objConnection)
        objCommand.Parameters.AddWithValue("@codice", codice)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        numresult = objReader.Item(0)
        objReader.Close()
        If numresult > 0 Then
            If numresult = 1 Then
                CheckBox3.Checked = False
                ' RiempiIdentificativi closes objConnection. When it loads one row it also sets
                ' TextBox22, which runs TextBox22_TextChanged before the reads below; hence the
                ' reopen that follows.
                RiempiIdentificativi(numresult)
                '---------------->RIEMPIMENTO MANUALE DEI CAMPI PER UNICO IDENTIFICATIVO=FALSE<----------------------
                If objConnection.State = ConnectionState.Closed Then
                    objConnection.Open()
                End If
                SQLStr = "SELECT * FROM Merce WHERE " & SQLwhere

                objCommand = New MySqlCommand(SQLStr, objConnection)
                objCommand.Parameters.AddWithValue("@codice", codice)
                objReader = objCommand.ExecuteReader()
                objReader.Read()

                ' Merce columns are read by position: 3 to 9 here, 10 to 12 after the
                ' IVACONSIGLIATA lookup, 13 to 16 joined into TextBox26, then 17 and 19. A change
                ' in the table's column order therefore shifts every field.
                TextBox3.Text = objReader.Item(3).ToString()
                TextBox4.Text = objReader.Item(4).ToString()
                TextBox5.Text = objReader.Item(5).ToString()
                TextBox6.Text = objReader.Item(6).ToString()
                TextBox7.Text = objReader.Item(7).ToString()
                TextBox8.Text = objReader.Item(8).ToString()
                TextBox9.Text = objReader.Item(9).ToString()

                ' objReader is still open on objConnection, and a MySqlConnection allows one open
                ' reader at a time, so this query uses objConnection2. The ID from column 0 is
                ' concatenated, and a missing Materiale row makes Read return False and Item raise
                ' an error.
                SQLStr = "SELECT IVACONSIGLIATA FROM Materiale WHERE Merce=" & objReader.Item(0)
                If objConnection2.State = ConnectionState.Closed Then objConnection2.Open()
                objCommand2 = New MySqlCommand(SQLStr, objConnection2)
                objReader2 = objCommand2.ExecuteReader()
                objReader2.Read()
                TextBox19.Text = objReader2.Item(0).ToString()
                objReader2.Close()
                TextBox10.Text = objReader.Item(10).ToString()
                TextBox11.Text = objReader.Item(11).ToString()
                TextBox12.Text = objReader.Item(12).ToString()

                ' Joined with no separator, so "A" in column 13 and "B" in column 14 become "AB".
                TextBox26.Text = objReader.Item(13).ToString() & objReader.Item(14).ToString() & objReader.Item(15).ToString() & objReader.Item(16).ToString()
                TextBox15.Text = objReader.Item(17).ToString()
                TextBoxImg.Text = objReader.Item(19).ToString()
                ' An empty path, or one that does not exist on disk, shows the placeholder image
                ' from ArcImg.PictureBoxNoFoto instead of loading a file.
                If TextBoxImg.Text <> "" Then
                    If File.Exists(TextBoxImg.Text) Then
                        PictureBoxImg.Load(TextBoxImg.Text)
                    Else
                        PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
                    End If
                Else
                    PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
                End If

                ' Fills the code box not used for the search: with RadioButton2 checked TextBox1
                ' gets column 1, otherwise TextBox2 gets column 2, so the code the user typed
                ' stays as entered.
                If RadioButton2.Checked = True Then
                    TextBox1.Text = objReader.Item(1).ToString()
                Else
                    TextBox2.Text = objReader.Item(2).ToString()
                End If
                objReader.Close()
            Else
                CheckBox3.Checked = True
                ' Here the grid holds several rows, so RiempiIdentificativi leaves TextBox22
                ' unchanged; the connection still has to be reopened below.
                RiempiIdentificativi(numresult)

                'Quando c'è l'identificativo
                If objConnection.State = ConnectionState.Closed Then
                    objConnection.Open()
                End If
                SQLStr = "SELECT * FROM Merce WHERE " & SQLwhere & " AND MultiBC=@multibc"

                objCommand = New MySqlCommand(SQLStr, objConnection)
                objCommand.Parameters.AddWithValue("@codice", codice)
                ' The identifier comes from DataGridView2.CurrentRow after RiempiIdentificativi
                ' refilled the grid. With no current row this raises an error and the method jumps
                ' to Errore.
                objCommand.Parameters.AddWithValue("@multibc", Convert.ToString(DataGridView2.Item(2, DataGridView2.CurrentRow.Index).Value))
                objReader = objCommand.ExecuteReader()
                objReader.Read()

                TextBox3.Text = objReader.Item(3).ToString()
                TextBox4.Text = objReader.Item(4).ToString()
                TextBox5.Text = objReader.Item(5).ToString()
                TextBox6.Text = objReader.Item(6).ToString()
                TextBox7.Text = objReader.Item(7).ToString()
                TextBox8.Text = objReader.Item(8).ToString()
                TextBox9.Text = objReader.Item(9).ToString()
                SQLStr = "SELECT IVACONSIGLIATA FROM Materiale WHERE Merce=" & objReader.Item(0)
                ' objConnection2 is used for the same reason as in the single-match branch:
                ' objReader is still open.
                If objConnection2.State = ConnectionState.Closed Then objConnection2.Open()
                objCommand3 = New MySqlCommand(SQLStr, objConnection2)
                objReader3 = objCommand3.ExecuteReader()
                objReader3.Read()
                TextBox19.Text = objReader3.Item(0).ToString()
                objReader3.Close()

                TextBox10.Text = objReader.Item(10).ToString()
                TextBox11.Text = objReader.Item(11).ToString()
                TextBox12.Text = objReader.Item(12).ToString()

                TextBox26.Text = objReader.Item(13).ToString() & objReader.Item(14).ToString() & objReader.Item(15).ToString() & objReader.Item(16).ToString()
                TextBox15.Text = objReader.Item(17).ToString()
                TextBoxImg.Text = objReader.Item(19).ToString()
                If TextBoxImg.Text <> "" Then
                    If File.Exists(TextBoxImg.Text) Then
                        PictureBoxImg.Load(TextBoxImg.Text)
                    Else
                        PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
                    End If
                Else
                    PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
                End If

                If RadioButton2.Checked = True Then
                    TextBox1.Text = objReader.Item(1).ToString()
                Else
                    TextBox2.Text = objReader.Item(2).ToString()
                End If
                objReader.Close()
            End If
        End If
' Any error jumps here. The normal path also reaches this label, with Err.Number 0.
Errore:
        ' The connection is closed before the error check, so both the normal path and the error
        ' path leave objConnection closed.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If Err.Number <> Nothing Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sFileName As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(sFileName, DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub
    ''' <summary>
    ''' Refills DataGridView2 with numero Merce rows that match the code in TextBox1 or TextBox2,
    ''' chosen by RadioButton1 as in riempicampidamerce3: column 0 gets the ID, column 1 CODBAR and
    ''' column 2 MultiBC. numero must not exceed the rows the query returns; with fewer rows Read
    ''' returns False and Item raises an error, which reaches the caller's handler because this
    ''' method has none.
    ''' </summary>
    Private Sub RiempiIdentificativi(ByVal numero As Integer)

        DataGridView2.Rows.Clear()
        Dim objCommand3 As MySqlCommand
        Dim objReader3 As MySqlDataReader
        Dim x As Integer
        Dim str As String
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        str = ""
        If RadioButton1.Checked = True Then
            str = "SELECT ID,MultiBC,CODBAR FROM Merce WHERE CODBAR=@codice"
            objCommand3 = New MySqlCommand(str, objConnection)
            objCommand3.Parameters.AddWithValue("@codice", TextBox1.Text)
        Else
            str = "SELECT ID,MultiBC,CODBAR FROM Merce WHERE CODINT=@codice"
            objCommand3 = New MySqlCommand(str, objConnection)
            objCommand3.Parameters.AddWithValue("@codice", TextBox2.Text)
        End If
        objReader3 = objCommand3.ExecuteReader()
        ' For numero 3 the loop reads three rows into grid rows 0, 1 and 2, adding one grid row
        ' per pass.
        For x = 0 To numero - 1
            objReader3.Read()
            DataGridView2.Rows.Add(1)
            DataGridView2.Item(0, x).Value = objReader3.Item(0).ToString()
            DataGridView2.Item(1, x).Value = objReader3.Item(2).ToString()
            DataGridView2.Item(2, x).Value = objReader3.Item(1).ToString()
        Next
        objReader3.Close()

        ' Closes the shared connection, so a caller that still needs it has to reopen it.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' With exactly one row, its MultiBC goes straight into TextBox22, which runs
        ' TextBox22_TextChanged without a click.
        If DataGridView2.RowCount = 1 Then
            TextBox22.Text = DataGridView2.Item(2, 0).Value
        End If
    End Sub
End Class
