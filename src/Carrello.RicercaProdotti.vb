' Lists the products in stock in a chosen warehouse and prepares one of them to be added to a
' cart. riempicombomagazzini fills two parallel combo boxes, with warehouse names in ComboBox4 and
' IDs in ComboBox3, and picking a name copies its index to the ID box. VECCHIORIEMPI works out
' each product's stock in that warehouse as loads minus unloads from Movimenti, applies the
' checked filters to Merce, and writes the matching rows to DataGridView2. Double-clicking a row
' copies it into the detail boxes, where quantity and price edits recompute totals and colour a
' quantity over stock. Every database method opens the shared objConnection if it is closed and
' closes it again on its normal path.
Imports System.IO

Partial Public Class Carrello
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The connection string is built once, when the form instance is created, from the path in
    ''' Principale.TextBox5. A later change to that text box does not reach this connection.
    ''' </summary>
    Private objConnection As New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBoxImg As System.Windows.Forms.PictureBox
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox10 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox9 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox8 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox11 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox12 As System.Windows.Forms.CheckBox

#Region "FUNZIONI ESTERNE PER FARE RIEMPIRE"
    ''' <summary>
    ''' Any runtime error jumps to Fine, which shows and logs it. That jump skips closing the open
    ''' readers and the connection. The grid is only appended to here and never cleared.
    ''' </summary>
    Private Sub VECCHIORIEMPI()
        On Error GoTo Fine

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        Dim objCMDSearch As OleDb.OleDbCommand
        Dim objDRSearch As OleDb.OleDbDataReader

        Dim sSQL2, sSQL3, sSQL4, sSQL5, sSQL6, sSQL7, sSQL8, sSQL9, sSQL10, sSQL11, sSQL12, tstr As String


        Dim idnumeric, icol As Integer
        icol = 0

        ''Reset stringhe aggiuntive di ricerca
        sSQL2 = ""
        sSQL3 = ""
        sSQL4 = ""
        sSQL5 = ""
        sSQL6 = ""
        sSQL7 = ""
        sSQL8 = ""
        sSQL9 = ""
        sSQL10 = ""
        sSQL11 = ""
        sSQL12 = ""

        ' Each checked box adds one AND clause, so a product must match every active filter.
        ' Single quotes are doubled so the typed text stays inside the Jet string literal.
        If CheckBox12.Checked = True Then
            '''Ricerca codice a barre
            sSQL12 = " AND CODBAR='" & TextBox22.Text.Replace("'", "''") & "' "
        End If

        If CheckBox1.Checked = True Then
            '''Ricerca libera
            sSQL2 = " AND CampoA3 LIKE '%" & TextBox1.Text.Replace("'", "''") & "%' "
        End If

        If CheckBox2.Checked = True Then
            '''Ricerca libera
            sSQL3 = " AND CampoA6 LIKE '%" & TextBox2.Text.Replace("'", "''") & "%' "
        End If

        If CheckBox3.Checked = True Then
            '''Ricerca libera
            sSQL4 = " AND CampoA11 LIKE '%" & TextBox3.Text.Replace("'", "''") & "%' "
        End If

        If CheckBox4.Checked = True Then
            '''Ricerca libera
            sSQL5 = " AND CampoA2 LIKE '%" & TextBox4.Text.Replace("'", "''") & "%' "
        End If

        If CheckBox5.Checked = True Then
            '''Ricerca libera
            sSQL6 = " AND MultiBC LIKE '%" & TextBox5.Text.Replace("'", "''") & "%' "
        End If

        '''Veicolo
        If CheckBox7.Checked = True Then
            '''Ricerca libera
            sSQL7 = " AND CampoA6 LIKE '%" & TextBox11.Text.Replace("'", "''") & "%' "
        End If

        '''Modello
        If CheckBox8.Checked = True Then
            '''Ricerca libera
            sSQL8 = " AND CampoA6 LIKE '%" & TextBox12.Text.Replace("'", "''") & "%' "
        End If

        '''Anno Modello
        If CheckBox9.Checked = True Then
            '''Ricerca libera
            sSQL9 = " AND CampoA6 LIKE '%" & TextBox13.Text.Replace("'", "''") & "%' "
        End If

        '''Codice Motore
        If CheckBox10.Checked = True Then
            '''Ricerca libera
            sSQL10 = " AND CampoA6 LIKE '%" & TextBox14.Text.Replace("'", "''") & "%' "
        End If

        If CheckBox11.Checked = True Then
            '''OEM
            sSQL11 = " AND CampoA6 LIKE '%" & TextBox15.Text.Replace("'", "''") & "%' "
        End If

        '''Esegue costruzione stringa SQL
        Dim sSQL As String = sSQL2 & sSQL3 & sSQL4 & sSQL5 & sSQL6 & sSQL7 & sSQL8 & sSQL9 & sSQL10 & sSQL11 & sSQL12

        ' gtimest first holds the number of distinct goods and is then reused as each product's
        ' stock. This is harmless because a VB For loop evaluates its end value only once, on
        ' entry.
        Dim gtimest, caric, scaric As Double
        Dim sSQL202 As String
        Dim objCMDSearch2 As OleDb.OleDbCommand
        Dim objDRSearch2 As OleDb.OleDbDataReader
        Dim objCMDSearch3 As OleDb.OleDbCommand
        Dim objDRSearch3 As OleDb.OleDbDataReader

        Dim i As Integer

        Dim caric2, scaric2 As Double
        Dim objCMDSearch4 As OleDb.OleDbCommand
        Dim objDRSearch4 As OleDb.OleDbDataReader
        Dim objCMDSearch5 As OleDb.OleDbCommand
        Dim objDRSearch5 As OleDb.OleDbDataReader

        Dim objCMDSearch6 As OleDb.OleDbCommand
        Dim objDRSearch6 As OleDb.OleDbDataReader

        Dim totricerca As Integer

        Dim objCMDSearch7 As OleDb.OleDbCommand
        Dim objDRSearch7 As OleDb.OleDbDataReader
        Dim objCMDSearch8 As OleDb.OleDbCommand
        Dim objDRSearch8 As OleDb.OleDbDataReader

        '''Recupera id delle merci di un certo magazzino non duplicato

        sSQL202 = "SELECT count(*) FROM (SELECT DISTINCT(Merce) FROM Movimenti WHERE Magazzino2=" & CLng(ComboBox3.Text) & ")"
        ' The count is read first so the loop below knows exactly how many rows to pull from the
        ' DISTINCT reader.
        objCMDSearch = New OleDb.OleDbCommand(sSQL202, objConnection)
        objDRSearch = objCMDSearch.ExecuteReader
        objDRSearch.Read()

        gtimest = objDRSearch.Item(0)


        objDRSearch.Close()

        '''Verifica giacenze
        If gtimest > 0 Then

            sSQL202 = "SELECT DISTINCT(Merce) FROM Movimenti WHERE Magazzino2=" & CLng(ComboBox3.Text)
            objCMDSearch2 = New OleDb.OleDbCommand(sSQL202, objConnection)
            objDRSearch2 = objCMDSearch2.ExecuteReader

            ' The loop calls Read exactly gtimest times. If fewer rows come back, Item(0) raises
            ' an error and control goes to Fine.
            For i = 0 To gtimest - 1
                objDRSearch2.Read()

                '''Carichi
                sSQL202 = "SELECT count(*) FROM Movimenti WHERE Merce=" & objDRSearch2.Item(0) & " and Tipologia='CARICO' AND  Magazzino2=" & CLng(ComboBox3.Text)

                objCMDSearch4 = New OleDb.OleDbCommand(sSQL202, objConnection)
                objDRSearch4 = objCMDSearch4.ExecuteReader

                objDRSearch4.Read()

                caric = objDRSearch4.Item(0)

                objDRSearch4.Close()

                ' The reset keeps a product with no loads from inheriting the previous product's
                ' sum. SUM is only queried when the count is above zero, because SUM over no rows
                ' returns NULL, which cannot be assigned to a Double.
                caric2 = 0

                If caric > 0 Then
                    sSQL202 = "SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & objDRSearch2.Item(0) & " and Tipologia='CARICO' AND  Magazzino2=" & CLng(ComboBox3.Text)
                    objCMDSearch6 = New OleDb.OleDbCommand(sSQL202, objConnection)
                    objDRSearch6 = objCMDSearch6.ExecuteReader

                    objDRSearch6.Read()

                    caric2 = objDRSearch6.Item(0)

                    objDRSearch6.Close()
                End If


                '''Scarichi
                sSQL202 = "SELECT count(*) FROM Movimenti WHERE Merce=" & objDRSearch2.Item(0) & " and Tipologia='SCARICO' AND  Magazzino2=" & CLng(ComboBox3.Text)

                objCMDSearch5 = New OleDb.OleDbCommand(sSQL202, objConnection)
                objDRSearch5 = objCMDSearch5.ExecuteReader

                objDRSearch5.Read()

                scaric = objDRSearch5.Item(0)

                objDRSearch5.Close()

                ' The same guard applies to unloads. Without the reset, a product with no SCARICO
                ' rows would subtract the previous product's unloads.
                scaric2 = 0

                If scaric > 0 Then
                    sSQL202 = "SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & objDRSearch2.Item(0) & " and Tipologia='SCARICO' AND  Magazzino2=" & CLng(ComboBox3.Text)
                    objCMDSearch7 = New OleDb.OleDbCommand(sSQL202, objConnection)
                    objDRSearch7 = objCMDSearch7.ExecuteReader

                    objDRSearch7.Read()

                    scaric2 = objDRSearch7.Item(0)

                    objDRSearch7.Close()
                End If


                ' For example, loads of 10 and 5 with one unload of 3 give caric2 = 15, scaric2 =
                ' 3 and a stock of 12. Products at zero or below are not listed.
                gtimest = caric2 - scaric2

                idnumeric = objDRSearch2.Item(0)

                If gtimest > 0 Then
                    ' The filter clauses are tested with a count on this one ID. A result of 0
                    ' jumps to Nonmostrare, just before Next, so the product is skipped without
                    ' adding a row.
                    tstr = "SELECT count(*) FROM Merce WHERE ID=" & idnumeric & sSQL

                    objCMDSearch8 = New OleDb.OleDbCommand(tstr, objConnection)
                    objDRSearch8 = objCMDSearch8.ExecuteReader
                    objDRSearch8.Read()

                    totricerca = objDRSearch8.Item(0)

                    objDRSearch8.Close()

                    If totricerca = 0 Then GoTo Nonmostrare


                    ' One row is appended, and every following write targets RowCount - 1, the row
                    ' just added.
                    DataGridView2.Rows.Add(1)

                    tstr = "SELECT * FROM Merce WHERE ID=" & idnumeric


                    objCMDSearch3 = New OleDb.OleDbCommand(tstr, objConnection)
                    objDRSearch3 = objCMDSearch3.ExecuteReader
                    objDRSearch3.Read()

                    ' Cells 0 and 1 both get the product ID. RiempiSelezionato reads cell 1 back
                    ' into TextBox16.
                    DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(0).Value = objDRSearch3.Item(0)
                    DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(1).Value = objDRSearch3.Item(0)
                    DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(2).Value = objDRSearch3.Item(1)

                    DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(4).Value = objDRSearch3.Item(3)

                    ' Cell 3 is filled only when Item(3) and Item(20) differ. When it is left
                    ' unset, RiempiSelezionato drops it from the description if it compares equal
                    ' to "".
                    If objDRSearch3.Item(3) <> objDRSearch3.Item(20) Then
                        DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(3).Value = objDRSearch3.Item(20)
                        icol = icol + 1
                    End If

                    ' Cell 4, cell 3 (when set) and cell 5 make up the description built in
                    ' RiempiSelezionato, with cell 5 shown in parentheses. Cell 7 becomes the
                    ' amount that CalcolaTotale multiplies by the quantity.
                    DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(5).Value = objDRSearch3.Item(17)


                    DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(6).Value = objDRSearch3.Item(4)

                    DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(7).Value = objDRSearch3.Item(9)

                    DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(8).Value = "S"

                    Dim ObjDRS As OleDb.OleDbDataReader
                    Dim objCMDS As OleDb.OleDbCommand

                    ' ToString turns a NULL IVAConsigliata into an empty string. If Materiale has
                    ' no row for the product, Read returns False and Item(0) raises an error that
                    ' goes to Fine.
                    tstr = "SELECT IVAConsigliata FROM Materiale WHERE Merce=" & objDRSearch3.Item(0)
                    objCMDS = New OleDb.OleDbCommand(tstr, objConnection)
                    ObjDRS = objCMDS.ExecuteReader
                    ObjDRS.Read()
                    DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(9).Value = ObjDRS.Item(0).ToString()
                    ObjDRS.Close()

                    ' Cell 10 holds the computed stock. It is copied to TextBox18, where
                    ' VerificaGiacenza and Button1_Click compare it with the quantity.
                    DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(10).Value = gtimest

                    ' Cell 11 stores the warehouse ID from ComboBox3, taken at its selected index.
                    DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(11).Value = ComboBox3.Items(ComboBox3.SelectedIndex).ToString()

                    ' The product reader stays open until here, so it was open at the same time as
                    ' the Materiale reader above.
                    objDRSearch3.Close()

                End If
Nonmostrare:
            Next i

            objDRSearch2.Close()
        End If

        ' Reached only on the normal path. An error jumps past this close straight to Fine.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

Fine:


        ' Err.Number is 0 when execution falls into Fine normally, so only a real error shows the
        ' message and appends a day/month/year hour:minute line to Error.log in the startup
        ' folder.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            'Write Error log file
            Dim strLogFileName As String

            strLogFileName = Application.StartupPath & "\Error.log"

            File.AppendAllText(strLogFileName, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & CStr(DateTime.Now.Hour) & ":" & CStr(DateTime.Now.Minute) & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        Else

        End If


    End Sub

    ''' <summary>
    ''' Both lists are filled from the same reader in Nome order, so index i is the same warehouse
    ''' in ComboBox4 (name) and ComboBox3 (ID). ComboBox4_SelectedIndexChanged relies on this
    ''' alignment.
    ''' </summary>
    Private Sub riempicombomagazzini()
        On Error GoTo Fine

        ' The lists are cleared first, so calling this again does not duplicate warehouses.
        ComboBox4.Items.Clear()
        ComboBox3.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim objCMDSearch As OleDb.OleDbCommand
        Dim objDRSearch As OleDb.OleDbDataReader

        Dim sSQL2 As String

        Dim i As Integer

        Dim nummag As Integer

        sSQL2 = "SELECT count(*) FROM Magazzino"

        objCMDSearch = New OleDb.OleDbCommand(sSQL2, objConnection)
        objDRSearch = objCMDSearch.ExecuteReader
        objDRSearch.Read()

        nummag = objDRSearch.Item(0)

        objDRSearch.Close()

        If nummag > 0 Then
            sSQL2 = "SELECT ID,Nome FROM Magazzino ORDER BY Nome"

            Dim objCMDSearch2 As OleDb.OleDbCommand
            Dim objDRSearch2 As OleDb.OleDbDataReader


            objCMDSearch2 = New OleDb.OleDbCommand(sSQL2, objConnection)
            objDRSearch2 = objCMDSearch2.ExecuteReader

            ' Exactly nummag rows are read. A shortfall makes Item fail and go to Fine.
            For i = 0 To nummag - 1
                objDRSearch2.Read()

                ComboBox4.Items.Add(objDRSearch2.Item(1))
                ComboBox3.Items.Add(objDRSearch2.Item(0))
            Next

            objDRSearch2.Close()

        Else
            ' With no warehouses, the name box is disabled and shows a placeholder text instead of
            ' a list.
            ComboBox4.Enabled = False
            ComboBox4.Text = "Nessun magazzino"
        End If


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' The caret position of the text is used as the index, so at 0 the first warehouse by name
        ' is selected. Setting the index raises SelectedIndexChanged, which aligns ComboBox3 and
        ' reloads the products. This runs after the connection is closed, so the handler works
        ' with a closed connection.
        ComboBox4.SelectedIndex = ComboBox4.SelectionStart


Fine:


        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            'Write Error log file
            Dim strLogFileName As String

            strLogFileName = Application.StartupPath & "\Error.log"

            File.AppendAllText(strLogFileName, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & CStr(DateTime.Now.Hour) & ":" & CStr(DateTime.Now.Minute) & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        Else

        End If
    End Sub

    ''' <summary>
    ''' Copying the index makes ComboBox3.Text the ID of the chosen warehouse. The queries convert
    ''' that text with CLng, and RiempiSelezionato copies it to TextBox19.
    ''' </summary>
    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ComboBox3.SelectedIndex = ComboBox4.SelectedIndex
        RiempiListaProdotti()
    End Sub

    ''' <summary>
    ''' Returns the detail fields to their "nothing selected" values. An ID of "0" in TextBox16
    ''' makes Button1_Click do nothing. Setting TextBox8, TextBox7 and TextBox9 raises their
    ''' TextChanged handlers, which recompute the colours and totals.
    ''' </summary>
    Private Sub CancProdottoSelezionato()
        TextBox16.Text = "0"
        TextBox6.Text = ""
        TextBox8.Text = "0"
        TextBox18.Text = "0"
        TextBox19.Text = "0"
        TextBox7.Text = "0.00"
        TextBox9.Text = "0.00"

        PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
    End Sub

    Private Sub DataGridView2_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellContentClick

    End Sub

    Private Sub DataGridView2_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellDoubleClick

        RiempiSelezionato()

    End Sub

    Private Sub RiempiSelezionato()
        ' Requires a current row and has no error handler, so a failed conversion or query raises
        ' an exception to the caller.
        TextBox16.Text = DataGridView2.Item(1, DataGridView2.CurrentRow.Index).Value

        ' A cell that was never set holds Nothing, and VB compares Nothing equal to "". For
        ' example, cell 4 "AB", cell 3 unset and cell 5 "X1" give "AB (X1)". With cell 3 "C2" the
        ' result is "AB C2 (X1)".
        If DataGridView2.Item(3, DataGridView2.CurrentRow.Index).Value = "" Then
            TextBox6.Text = DataGridView2.Item(4, DataGridView2.CurrentRow.Index).Value & " (" & DataGridView2.Item(5, DataGridView2.CurrentRow.Index).Value & ")"
        Else
            TextBox6.Text = DataGridView2.Item(4, DataGridView2.CurrentRow.Index).Value & " " & DataGridView2.Item(3, DataGridView2.CurrentRow.Index).Value & " (" & DataGridView2.Item(5, DataGridView2.CurrentRow.Index).Value & ")"
        End If

        TextBox7.Text = DataGridView2.Item(7, DataGridView2.CurrentRow.Index).Value
        ' Setting "1" raises TextChanged, which runs VerificaGiacenza before TextBox18 gets this
        ' row's stock further down. The colour check therefore uses the previous stock value. If
        ' the text is already "1", no event fires.
        TextBox8.Text = "1"

        Dim objCMDSearch As OleDb.OleDbCommand
        Dim objDRSearch As OleDb.OleDbDataReader

        Dim sSQL2, tstr As String

        '''Verifica Foto
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' The Merce row is read again only to get the picture path in column 19.
        tstr = "SELECT * FROM Merce WHERE ID=" & CLng(TextBox16.Text)

        objCMDSearch = New OleDb.OleDbCommand(tstr, objConnection)
        objDRSearch = objCMDSearch.ExecuteReader
        objDRSearch.Read()

        sSQL2 = objDRSearch.Item(19).ToString

        ' An empty path or a file that does not exist both fall back to the placeholder picture
        ' from ArcImg.PictureBoxNoFoto.
        If sSQL2 <> "" Then
            If File.Exists(sSQL2) = True Then
                PictureBoxImg.Load(sSQL2)
            Else
                PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
            End If
        Else
            PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
        End If

        TextBox18.Text = DataGridView2.Item(10, DataGridView2.CurrentRow.Index).Value

        TextBox19.Text = Me.ComboBox3.Text


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    Private Sub TextBox8_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox8.TextChanged

        VerificaGiacenza()
        CalcolaTotale()

    End Sub

    ''' <summary>
    ''' The check runs only when both texts are numeric. Int truncates both sides, so quantity 5.7
    ''' against stock 5 compares 5 with 5 and stays black, while 6 against 5 turns the quantity, the
    ''' stock and both labels red.
    ''' </summary>
    Private Sub VerificaGiacenza()
        If IsNumeric(TextBox8.Text) And IsNumeric(TextBox18.Text) Then
            If Int(TextBox8.Text * 1) > Int(TextBox18.Text * 1) Then
                TextBox8.ForeColor = Color.Red
                TextBox18.ForeColor = Color.Red
                Label5.ForeColor = Color.Red
                Label11.ForeColor = Color.Red
            Else
                TextBox8.ForeColor = Color.Black
                TextBox18.ForeColor = Color.Black
                Label5.ForeColor = Color.Black
                Label11.ForeColor = Color.Black

            End If
        End If
    End Sub

    Private Sub TextBox7_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox7.TextChanged

        CalcolaTotale()

    End Sub

    Private Sub TextBox9_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox9.TextChanged
        CalcolaTotale()
    End Sub

    ''' <summary>
    ''' Any non-numeric field leaves the totals unchanged. Dots are replaced with commas before the
    ''' implicit conversion, so parsing expects a comma decimal separator.
    ''' </summary>
    Private Sub CalcolaTotale()
        If Not IsNumeric(TextBox7.Text) Then Exit Sub
        If Not IsNumeric(TextBox8.Text) Then Exit Sub
        If Not IsNumeric(TextBox9.Text) Then Exit Sub

        ' TextBox17 = round(amount × quantity, 2). TextBox10 = TextBox17 + TextBox9, rounded
        ' again. For example, "12.50" × "3" gives 37.5, and adding "2,00" gives 39.5. The rounded
        ' TextBox17 text is what gets added.
        TextBox17.Text = Math.Round((TextBox7.Text.Replace(".", ",") * 1) * (TextBox8.Text.Replace(".", ",") * 1), 2)
        TextBox10.Text = Math.Round(TextBox17.Text.Replace(".", ",") * 1 + TextBox9.Text.Replace(".", ",") * 1, 2)
    End Sub
#End Region


    Private Sub Label5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label5.Click

    End Sub

    ''' <summary>
    ''' The checks run in order: quantity against stock, then a customer in ComboBox2, then a
    ''' selected product. Only the first failing check acts. The product check exits without a
    ''' message.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '''Aggiunge prodotto al carrello

        '''Controlla disponibilità in giacenza
        If CDbl(TextBox8.Text) * 1 > CDbl(TextBox18.Text) * 1 Then
            MsgBox("La quantità desiderata supera la quantità in giacenze nel magazzino selezionato!" & vbCrLf & "Modificare per proseguire.", MsgBoxStyle.Exclamation, Nothing)
            Exit Sub
        End If

        '''Controlla se id cliente selezionato
        If ComboBox2.Text = "" Then
            MsgBox("Prima di poter comporre un carrello è necessario associarlo ad un Cliente!", MsgBoxStyle.Exclamation, Nothing)
            Exit Sub
        End If

        '''Controlla se id prodotto selezionato
        If CDbl(TextBox16.Text) = 0 Then
            Exit Sub
        End If

        '''Aggiunge prodotto al carrello
        ADDCarrello()

    End Sub

End Class
