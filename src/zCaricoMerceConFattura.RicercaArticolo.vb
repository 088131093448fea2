' Looks up an article by barcode or internal code and fills the goods-loading form from either the
' price-list table, read through the OleDb connection objConnection2, or the goods table Merce,
' read through the MySQL connection objConnection. ricercalistino starts from the barcode: a
' price-list hit goes to riempicampi, otherwise Merce is counted and a single match goes to
' riempicampidamerce while several matches only fill the identifier list. ricercalistino2 and the
' Enter handler on TextBox2 start from the internal code instead. Both connections are form-level
' and shared, so each routine opens them only when closed and closes them only after testing
' State, which lets a nested call close them early without an error. Form load also sets ModuloROL
' and fills the combo boxes.
Imports MySql.Data.MySqlClient
Partial Public Class zCaricoMerceConFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Chooses the source for the fields: the price list, which is checked only by the barcode in
    ''' TextBox1 whatever RadioButton1 says, then Merce, keyed by barcode or internal code according
    ''' to RadioButton1.
    ''' </summary>
    Private Sub ricercalistino()
        On Error GoTo DbError2
        ' Both connections are opened because riempicampi needs both; riempicampi closes them
        ' itself, which is why the closes at the end test State first.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        If objConnection2.State = ConnectionState.Closed Then objConnection2.Open()
        Dim sql As String = "SELECT count(*) FROM Listini WHERE CODBAR=?"
        Dim cerca As New OleDb.OleDbCommand(sql, objConnection2)
        ' OleDb binds "?" markers by position, so the name given here is ignored and only the
        ' order of the added parameters matters.
        cerca.Parameters.AddWithValue("?", TextBox1.Text)
        Dim rs As OleDb.OleDbDataReader = cerca.ExecuteReader
        rs.Read()
        Dim c As Integer = rs.Item(0)
        rs.Close()
        If c > 0 Then
            riempicampi()
        Else
            Dim valore As String
            If RadioButton1.Checked Then
                sql = "SELECT count(*) FROM Merce WHERE CODBAR=@chiave"
                valore = TextBox1.Text
            Else
                sql = "SELECT count(*) FROM Merce WHERE CODINT=@chiave"
                valore = TextBox2.Text
            End If
            Dim cerca2 As New MySqlCommand(sql, objConnection)
            cerca2.Parameters.AddWithValue("@chiave", valore)
            Dim rs2 As MySqlDataReader = cerca2.ExecuteReader
            rs2.Read()
            Dim c2 As Integer = rs2.Item(0)
            rs2.Close()
            ' Exactly one Merce row clears CheckBox3 and loads that row into the fields; several
            ' rows set CheckBox3 and only fill the identifier list through RiempiIdentificativi;
            ' no row empties DataGridView2.
            If c2 = 1 Then
                CheckBox3.Checked = False
                RiempiIdentificativi(c2)
                riempicampidamerce()

            ElseIf c2 > 1 Then
                CheckBox3.Checked = True
                RiempiIdentificativi(c2)
            Else
                CheckBox3.Checked = False
                DataGridView2.Rows.Clear()
            End If
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If objConnection2.State = ConnectionState.Open Then objConnection2.Close()
        Exit Sub
' Shows the error and appends a line to Error.log in the startup folder. Connections opened above
' are then closed on this path.
DbError2:
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
        ' The timestamp is built from unpadded parts, so a time of 9:07 is logged as "Ora:9:7".
        IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If objConnection2.State = ConnectionState.Open Then objConnection2.Close()
    End Sub
    ''' <summary>
    ''' Fills the fields from the price-list row for the barcode, then sets TextBox2 to the internal
    ''' code already in Merce or to a proposed one. The reader rs stays open across the MySQL
    ''' queries because column 12 is read only at the end; the two readers sit on different
    ''' connections.
    ''' </summary>
    Private Sub riempicampi()
        On Error GoTo DbError2
        If objConnection2.State = ConnectionState.Closed Then objConnection2.Open()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim sql As String = "SELECT * FROM Listini WHERE CODBAR=?"
        Dim cerca As New OleDb.OleDbCommand(sql, objConnection2)
        cerca.Parameters.AddWithValue("?", TextBox1.Text)
        Dim rs As OleDb.OleDbDataReader = cerca.ExecuteReader
        rs.Read()
        ' Price-list ordinals do not follow field order: TextBox4 takes column 10 and TextBox7
        ' column 2, unlike the one-to-one mapping used for Merce rows.
        TextBox3.Text = rs.Item(3).ToString
        TextBox4.Text = rs.Item(10).ToString
        TextBox5.Text = rs.Item(4).ToString
        TextBox6.Text = rs.Item(6).ToString
        TextBox7.Text = rs.Item(2).ToString
        TextBox8.Text = rs.Item(9).ToString
        TextBox9.Text = rs.Item(11).ToString
        TextBox10.Text = rs.Item(5).ToString
        TextBox11.Text = rs.Item(7).ToString
        TextBox12.Text = rs.Item(8).ToString
        sql = "SELECT count(*) FROM Merce WHERE CODBAR=@codbar"
        Dim cerca2 As New MySqlCommand(sql, objConnection)
        cerca2.Parameters.AddWithValue("@codbar", TextBox1.Text)
        Dim rs2 As MySqlDataReader = cerca2.ExecuteReader
        rs2.Read()
        Dim c As Object = rs2.Item(0)
        rs2.Close()
        ' A barcode already present in Merce reuses its stored CODINT; otherwise a placeholder
        ' code is proposed.
        If c > 0 Then
            sql = "SELECT CODINT FROM Merce WHERE CODBAR=@codbar"
            Dim objSQL6 As New MySqlCommand(sql, objConnection)
            objSQL6.Parameters.AddWithValue("@codbar", TextBox1.Text)
            Dim objDR6 As MySqlDataReader = objSQL6.ExecuteReader
            objDR6.Read()

            TextBox2.Text = objDR6.Item(0).ToString
            objDR6.Close()
        Else
            ' In MySQL "WHERE 1" matches every row. max(ID) is NULL on an empty table, so the
            ' count below replaces it with 0 before adding 1.
            sql = "SELECT max(ID) FROM Merce WHERE 1"
            Dim cerca3 As New MySqlCommand(sql, objConnection)
            Dim rs3 As MySqlDataReader = cerca3.ExecuteReader
            rs3.Read()
            Dim mx2 As Object = rs3.Item(0)
            rs3.Close()

            sql = "SELECT count(*) FROM Merce WHERE 1"
            Dim cerca4 As New MySqlCommand(sql, objConnection)
            Dim rs4 As MySqlDataReader = cerca4.ExecuteReader
            rs4.Read()
            Dim count2 As Object = rs4.Item(0)
            rs4.Close()
            If count2 = 0 Then mx2 = 0

            ' With a highest ID of 57 this shows "CODINT(58)"; with an empty table it shows
            ' "CODINT(1)". Nothing is written to Merce here.
            TextBox2.Text = "CODINT(" & mx2 + 1 & ")"
        End If

        Dim s As String
        ' Column 12 is trimmed of spaces at both ends so it can equal a ComboBox2 item exactly.
        Dim scorta As String = rs.Item(12).ToString
        Dim scorta2 As String = scorta.TrimEnd(" "c)
        s = scorta2.TrimStart(" "c)
        rs.Close()
        ' A value already in the list is selected; any other value is written into the editable
        ' text through SelectedText.
        If ComboBox2.Items.Contains(s) Then
            ComboBox2.SelectedItem = s
        Else
            ComboBox2.SelectedText = s
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If objConnection2.State = ConnectionState.Open Then objConnection2.Close()
        Exit Sub
DbError2:
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
        IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
    End Sub
    ''' <summary>
    ''' Loads one Merce row into all fields, keyed by barcode or internal code as RadioButton1
    ''' decides; when no row matches, canc2 clears the form. If several rows match, only the first
    ''' one returned is read.
    ''' </summary>
    Private Sub riempicampidamerce()
        On Error GoTo DbError2
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim sql As String
        Dim clausola As String
        Dim valore As String
        If RadioButton1.Checked Then
            ' clausola is always one of two fixed strings, so only the user's value travels as a
            ' parameter.
            clausola = "CODBAR=@chiave"
            valore = TextBox1.Text
        Else
            clausola = "CODINT=@chiave"
            valore = TextBox2.Text
        End If
        sql = "SELECT count(*) FROM Merce WHERE " & clausola
        Dim cerca As New MySqlCommand(sql, objConnection)
        cerca.Parameters.AddWithValue("@chiave", valore)
        Dim rs As MySqlDataReader = cerca.ExecuteReader
        rs.Read()
        Dim c As Object = rs.Item(0)
        rs.Close()
        If c > 0 Then
            sql = "SELECT * FROM Merce WHERE " & clausola
            Dim cerca2 As New MySqlCommand(sql, objConnection)
            cerca2.Parameters.AddWithValue("@chiave", valore)

            Dim dbRead2 As MySqlDataReader = cerca2.ExecuteReader
            dbRead2.Read()
            ' Merce columns 1 to 12 map one to one onto TextBox1 to TextBox12; column 19 holds the
            ' image path, 17 the ComboBox2 value, and 13 to 16 are joined without separators into
            ' TextBox26.
            TextBox1.Text = dbRead2.Item(1).ToString
            TextBox2.Text = dbRead2.Item(2).ToString
            TextBox3.Text = dbRead2.Item(3).ToString
            TextBox4.Text = dbRead2.Item(4).ToString
            TextBox5.Text = dbRead2.Item(5).ToString
            TextBox6.Text = dbRead2.Item(6).ToString
            TextBox7.Text = dbRead2.Item(7).ToString
            TextBox8.Text = dbRead2.Item(8).ToString
            TextBox9.Text = dbRead2.Item(9).ToString
            TextBox10.Text = dbRead2.Item(10).ToString
            TextBox11.Text = dbRead2.Item(11).ToString
            TextBox12.Text = dbRead2.Item(12).ToString
            TextBoxImg.Text = dbRead2.Item(19).ToString
            ' An empty path or a path to a missing file both show the placeholder picture from
            ' ArcImg.
            If TextBoxImg.Text <> "" Then
                If IO.File.Exists(TextBoxImg.Text) Then
                    PictureBoxImg.Load(TextBoxImg.Text)
                Else
                    PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
                End If
            Else
                PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
            End If
            ' Clearing SelectedIndex first stops an earlier choice surviving when the value is not
            ' a list item; the Text fallback below then shows such a value anyway.
            ComboBox2.SelectedIndex = -1
            ComboBox2.SelectedItem = dbRead2.Item(17).ToString
            If ComboBox2.Text = "" Then
                ComboBox2.Text = dbRead2.Item(17).ToString
            End If
            TextBox26.Text = dbRead2.Item(13).ToString & dbRead2.Item(14).ToString & dbRead2.Item(15).ToString & dbRead2.Item(16).ToString
            ' The query text is built before dbRead2 closes because it needs column 0 of that row;
            ' the reader must close before objSQL2 runs, since a MySQL connection allows only one
            ' open reader at a time.
            sql = "SELECT IVAConsigliata FROM Materiale WHERE Merce=" & dbRead2.Item(0).ToString
            dbRead2.Close()
            Dim objSQL2 As New MySqlCommand(sql, objConnection)
            Dim objDR2 As MySqlDataReader = objSQL2.ExecuteReader
            objDR2.Read()
            ' Only the first matching Materiale row sets ComboBox8.
            ComboBox8.Text = objDR2.Item(0).ToString
            objDR2.Close()
        Else
            canc2()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
DbError2:
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
        IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
    End Sub
    ''' <summary>
    ''' On Enter, character 13, with a non-empty internal code, copies the matching barcode into
    ''' TextBox1 or clears the form through canc. calcolagiacenza runs after every key press, not
    ''' only after Enter.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        If Asc(e.KeyChar) = 13 And TextBox2.Text <> "" Then
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            Dim sSQL As String = "SELECT Count(*) FROM Merce WHERE CODINT=@codint"
            Dim objSQL As New MySqlCommand(sSQL, objConnection)
            objSQL.Parameters.AddWithValue("@codint", TextBox2.Text)
            Dim objDR As MySqlDataReader = objSQL.ExecuteReader
            objDR.Read()
            Dim i As Integer = objDR.Item(0)
            objDR.Close()
            If i > 0 Then
                sSQL = "SELECT CODBAR FROM Merce WHERE CODINT=@codint"
                Dim objSQL2 As New MySqlCommand(sSQL, objConnection)
                objSQL2.Parameters.AddWithValue("@codint", TextBox2.Text)
                Dim objDR2 As MySqlDataReader = objSQL2.ExecuteReader
                objDR2.Read()
                Dim codbar As String = objDR2.Item(0).ToString
                objDR2.Close()
                TextBox1.Text = codbar
            Else
                canc()
            End If
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End If
        calcolagiacenza()
    End Sub
    ''' <summary>
    ''' Internal-code counterpart of ricercalistino: riempicampi2 runs only when some Merce row has
    ''' TextBox2's CODINT, otherwise the fields are left as they are.
    ''' </summary>
    Private Sub ricercalistino2()
        On Error GoTo DbError2
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim sql As String = "SELECT count(*) FROM Merce WHERE CODINT=@codint"
        Dim cerca As New MySqlCommand(sql, objConnection)
        cerca.Parameters.AddWithValue("@codint", TextBox2.Text)
        Dim rs As MySqlDataReader = cerca.ExecuteReader
        rs.Read()
        Dim c As Integer = rs.Item(0)
        rs.Close()
        If c > 0 Then
            riempicampi2()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
DbError2:
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
        IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Uses the same Merce column mapping as riempicampidamerce but is always keyed by CODINT and
    ''' skips the Materiale lookup; TextBox1 is filled from column 1 after the other fields.
    ''' </summary>
    Private Sub riempicampi2()
        On Error GoTo DbError2
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim sql As String = "SELECT * FROM Merce WHERE CODINT=@codint"
        Dim cerca As New MySqlCommand(sql, objConnection)
        cerca.Parameters.AddWithValue("@codint", TextBox2.Text)
        Dim rs As MySqlDataReader = cerca.ExecuteReader
        rs.Read()
        TextBox3.Text = rs.Item(3).ToString
        TextBox4.Text = rs.Item(4).ToString
        TextBox5.Text = rs.Item(5).ToString
        TextBox6.Text = rs.Item(6).ToString
        TextBox7.Text = rs.Item(7).ToString
        TextBox8.Text = rs.Item(8).ToString
        TextBox9.Text = rs.Item(9).ToString
        TextBox10.Text = rs.Item(10).ToString
        TextBox11.Text = rs.Item(11).ToString
        TextBox12.Text = rs.Item(12).ToString
        ComboBox2.SelectedIndex = -1
        ComboBox2.SelectedItem = rs.Item(17).ToString
        TextBoxImg.Text = rs.Item(19).ToString
        ' AndAlso skips File.Exists when the path is empty.
        If TextBoxImg.Text <> "" AndAlso IO.File.Exists(TextBoxImg.Text) Then
            PictureBoxImg.Load(TextBoxImg.Text)
        Else
            PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
        End If
        TextBox26.Text = rs.Item(13).ToString & rs.Item(14).ToString & rs.Item(15).ToString & rs.Item(16).ToString
        TextBox1.Text = rs.Item(1).ToString
        If ComboBox2.Text = "" Then
            ComboBox2.Text = rs.Item(17).ToString
        End If
        rs.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
DbError2:
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
        IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
    End Sub

    ''' <summary>
    ''' TextBox4 and its label are shown only when Principale.TextBox1 holds "Amministratore".
    ''' Barcode search mode is preselected and TextBox13 starts at "0" before the combo boxes are
    ''' filled.
    ''' </summary>
    Private Sub zCaricoMerceConFattura_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ControllaROL()
        If Principale.TextBox1.Text <> "Amministratore" Then
            TextBox4.Visible = False
            Label4.Visible = False
        Else
            TextBox4.Visible = True
            Label4.Visible = True
        End If
        RadioButton1.Checked = True
        TextBox13.Text = "0"
        riempicombomagazzini()
        riempicomboclienti()
        riempicodici()

        riempiMisura()
        riempiiva()

        riempiCombo()
        RiempiComboTipologie()
    End Sub
    ''' <summary>
    ''' Sets ModuloROL to 1 only when exactly one Table19 row has CODICE 'ROL', CampoA2 'B' and
    ''' Note2 equal to the Sblocco value from DatiSoftware followed by "MMS"; zero or two such rows
    ''' give 0. Under On Error Resume Next a failed step is skipped, so if the count cannot be read,
    ''' i keeps its default 0.
    ''' </summary>
    Private Sub ControllaROL()
        On Error Resume Next

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim SQL As String = "SELECT Sblocco FROM DatiSoftware WHERE ID=0"
        Dim leggiSblocco As New MySqlCommand(SQL, objConnection)
        Dim dbReader As MySqlDataReader = leggiSblocco.ExecuteReader
        dbReader.Read()
        Dim Sblocco As String = dbReader.Item(0)
        dbReader.Close()
        SQL = "SELECT Count(*) FROM Table19 WHERE (CODICE='ROL' AND CampoA2='B') and Note2=@note2"
        Dim cerca As New MySqlCommand(SQL, objConnection)
        cerca.Parameters.AddWithValue("@note2", Sblocco & "MMS")
        Dim rs As MySqlDataReader = cerca.ExecuteReader
        rs.Read()
        Dim i As Integer = rs.Item(0)
        rs.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If i = 1 Then
            ModuloROL = 1
        Else
            ModuloROL = 0
        End If
    End Sub
    ''' <summary>
    ''' Refills ComboBox7 with Misura names; clearing first keeps repeated calls from duplicating
    ''' entries. The count query fixes how many rows the loop reads from the second query.
    ''' </summary>
    Private Sub riempiMisura()
        On Error GoTo DbError
        ComboBox7.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim sql As String
        Dim contami As Integer
        sql = "SELECT count(*) FROM Misura "
        Dim cercami As New MySqlCommand(sql, objConnection)
        Dim rsmi As MySqlDataReader = cercami.ExecuteReader
        rsmi.Read()
        contami = rsmi.Item(0)
        rsmi.Close()
        If contami > 0 Then
            sql = "SELECT Nome FROM Misura "
            Dim cercami2 As New MySqlCommand(sql, objConnection)
            Dim rsmi2 As MySqlDataReader = cercami2.ExecuteReader
            Dim i As Integer
            For i = 0 To contami - 1
                rsmi2.Read()
                ComboBox7.Items.Add(rsmi2.Item(0))
            Next
            rsmi2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
DbError:
        ' Err.Number.ToString adds no leading space here, unlike Str in the other handlers.
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
        IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
    End Sub

End Class
