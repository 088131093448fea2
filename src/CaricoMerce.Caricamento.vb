' Loads goods into a warehouse. On load the form sets ModuloROL, fills the warehouse, type,
' supplier and VAT combos, and switches to barcode entry. A typed internal code (TextBox2) goes
' through ricercalistino2 into riempicampi2, which copies the matching Merce row into the
' controls. Button1 checks the input and then runs a fixed chain of save steps before clearing the
' form. Each database method opens the shared objConnection only if it is closed and closes it
' again. MAGAZZINO and FornitoriID hold database IDs in the same order as the items of ComboBox1
' and ComboBox2.
Imports System.IO
Imports System.Data.OleDb

Partial Public Class CaricoMerce
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Counts Merce rows whose CODINT equals TextBox2 and calls riempicampi2 only when the count is
    ''' above zero. Single quotes are doubled so the value stays one SQL literal, e.g. O'Neil is
    ''' sent as O''Neil.
    ''' </summary>
    Private Sub ricercalistino2()
        ' An error jumps to Exit_Err. Success also falls through to Exit_Err, where Err.Number is
        ' 0 and the sub simply exits.
        On Error GoTo Exit_Err
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim objCommand As OleDbCommand
        Dim objReader As OleDbDataReader
        Dim STRSQL As String
        STRSQL = "SELECT count(*) FROM Merce WHERE CODINT='" & TextBox2.Text.Replace("'", "''") & "'"

        objCommand = New OleDbCommand(STRSQL, objConnection)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        Dim conta As Integer = objReader(0)
        objReader.Close()
        If conta > 0 Then
            riempicampi2()
        End If
        ' Reached only when no error occurred. After an error, control goes straight to Exit_Err.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' Builds the log line from unpadded date parts, so 9:05 is written as 9:5. It shows the message
' and appends the line to Error.log in the application folder.
Exit_Err:
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path As String = String.Concat(Application.StartupPath, "\Error.log")
            Dim errore As String() = New String() {Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute, " - Error Number: ", Err.Number, " Line:", Erl, " in Form ", Me.Name.ToString, " - Descrizione Tecnica: ", Err.Description, vbNewLine}
            File.AppendAllText(path, String.Concat(errore))
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Returns without touching the fields if TextBox1's barcode already exists in Merce. When
    ''' TextBox16 is filled, the check also requires that MultiBC. Otherwise it copies the first row
    ''' with CODINT = TextBox2 into the controls, by column position.
    ''' </summary>
    Private Sub riempicampi2()
        On Error GoTo Exit_Err
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim campo As String
        Dim objCommand As OleDbCommand
        Dim objReader As OleDbDataReader
        Dim conta
        ' With TextBox16 empty the filter becomes "CODBAR=? AND 1", so only the barcode counts.
        ' With "A2" it becomes "CODBAR=? AND MultiBC='A2'".
        If TextBox16.Text = "" Then
            campo = "1"
        Else
            campo = "MultiBC='" & TextBox16.Text.Replace("'", "''") & "'"
        End If
        Dim STRSQL As String
        STRSQL = "SELECT count(*) FROM Merce WHERE CODBAR=? AND " & campo

        objCommand = New OleDbCommand(STRSQL, objConnection)
        ' OleDb binds ? placeholders by position, so the name @CODBAR is ignored and only the
        ' order of added parameters matters.
        objCommand.Parameters.AddWithValue("@CODBAR", TextBox1.Text)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        conta = objReader(0)
        objReader.Close()
        If conta > 0 Then
            Exit Sub
        Else
            STRSQL = "SELECT * FROM Merce WHERE CODINT='" & TextBox2.Text.Replace("'", "''") & "'"

            Dim objCommand2 As OleDbCommand
            Dim objReader2 As OleDbDataReader
            objCommand2 = New OleDbCommand(STRSQL, objConnection)
            objReader2 = objCommand2.ExecuteReader()
            objReader2.Read()
            ' Columns are read by ordinal, so this mapping depends on Merce's column order.
            ' Columns 3–12 go to TextBox3–TextBox12, 17 to the supplier combo, 13–16 to TextBox26,
            ' 1 to TextBox1 and 19 to the image path.
            TextBox3.Text = objReader2(3).ToString
            TextBox4.Text = objReader2(4).ToString
            TextBox5.Text = objReader2(5).ToString
            TextBox6.Text = objReader2(6).ToString
            TextBox7.Text = objReader2(7).ToString
            TextBox8.Text = objReader2(8).ToString
            TextBox9.Text = objReader2(9).ToString
            TextBox10.Text = objReader2(10).ToString
            TextBox11.Text = objReader2(11).ToString
            TextBox12.Text = objReader2(12).ToString
            ' Clearing the selection first means a supplier name missing from the items leaves
            ' nothing selected. The fallback below then writes the name as text.
            ComboBox2.SelectedIndex = -1
            ComboBox2.SelectedItem = objReader2(17).ToString
            ' The four columns are joined with no separator, e.g. "A", "B", "" and "C" give "ABC".
            TextBox26.Text = objReader2(13).ToString + objReader2(14).ToString + objReader2(15).ToString + objReader2(16).ToString
            TextBox1.Text = objReader2(1).ToString
            TextBoxImg.Text = objReader2(19).ToString
            ' A missing or unreadable image file raises an error, which On Error sends to
            ' Exit_Err.
            If TextBoxImg.Text <> "" Then
                PictureBoxImg.Load(TextBoxImg.Text)
            End If
            If ComboBox2.Text = "" Then
                ComboBox2.Text = objReader2(17).ToString
            End If
            objReader2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Exit_Err:
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path As String = String.Concat(Application.StartupPath, "\Error.log")
            Dim errore As String() = New String() {Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute, " - Error Number: ", Err.Number, " Line:", Erl, " in Form ", Me.Name.ToString, " - Descrizione Tecnica: ", Err.Description, vbNewLine}
            File.AppendAllText(path, String.Concat(errore))
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' ControllaROL runs first so ModuloROL is set before anything else. TextBox4 and its label are
    ''' shown only when Principale.TextBox1 reads "Amministratore".
    ''' </summary>
    Private Sub CaricoMerce_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ControllaROL()
        If Principale.TextBox1.Text <> "Amministratore" Then
            TextBox4.Visible = False
            Label4.Visible = False
        Else
            TextBox4.Visible = True
            Label4.Visible = True
        End If
        ' Setting Checked raises RadioButton1_CheckedChanged, which enables barcode entry and
        ' shows Button4.
        RadioButton1.Checked = True
        TextBox13.Text = "0"
        riempicombomagazzini()
        RiempiComboTipologie()
        riempiCombo()
        riempiiva()
    End Sub

    ''' <summary>
    ''' Fills ComboBox3 with types in descending Tipologia order and selects the first one. It
    ''' copies that type into TextBox12, then reads columns 2–5 of its row into Label5, Label6,
    ''' Label10 and Label11.
    ''' </summary>
    Private Sub RiempiComboTipologie()
        ComboBox3.Items.Clear()
        Dim sSQL As String

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim cmdGetTipologia As OleDbCommand
        Dim dtrTipologia As OleDbDataReader
        Dim objCMD As OleDbCommand
        Dim objReader As OleDbDataReader

        Dim Sp1 As String = ""
        Dim Sp2 As String = ""
        Dim Sp3 As String = ""
        Dim Sp4 As String = ""
        Dim conta As Integer
        sSQL = "SELECT count(*) FROM TipologieMerce"
        objCMD = New OleDbCommand(sSQL, objConnection)
        objReader = objCMD.ExecuteReader()
        objReader.Read()
        conta = objReader(0)
        objReader.Close()

        sSQL = "SELECT * FROM TipologieMerce ORDER BY Tipologia DESC"
        objCMD = New OleDbCommand(sSQL, objConnection)
        objReader = objCMD.ExecuteReader()
        ' The earlier count bounds the loop, so exactly conta rows are read from the sorted
        ' result.
        For Riga = 0 To conta - 1
            objReader.Read()
            ComboBox3.Items.Add(objReader(1))
        Next
        objReader.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' With no text typed, SelectionStart is 0, so this selects the first item, the highest
        ' Tipologia.
        If ComboBox3.Items.Count > 0 Then ComboBox3.SelectedIndex = ComboBox3.SelectionStart
        TextBox12.Text = ComboBox3.Text
        ' With no types the label lookup is skipped. The connection was already closed above.
        If TextBox12.Text = "" Then
            Exit Sub
        End If
        Sp1 = ""
        Sp2 = ""
        Sp3 = ""
        Sp4 = ""
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        sSQL = "SELECT * FROM TipologieMerce WHERE Tipologia='" & ComboBox3.Text.Replace("'", "''") & "'"
        cmdGetTipologia = New OleDbCommand(sSQL, objConnection)
        dtrTipologia = cmdGetTipologia.ExecuteReader()
        dtrTipologia.Read()

        Sp1 = dtrTipologia(2)
        Sp2 = dtrTipologia(3)
        Sp3 = dtrTipologia(4)
        Sp4 = dtrTipologia(5)
        dtrTipologia.Close()
        Label5.Text = Sp1
        Label6.Text = Sp2
        Label10.Text = Sp3
        Label11.Text = Sp4

    End Sub

    Private Sub riempiiva()
        ' Adds the rates in order IVA1 to IVA4, so index 3 below is IVA4. The items are not
        ' cleared first.
        ComboBox4.Items.Add(Principale.IVA1.Text)
        ComboBox4.Items.Add(Principale.IVA2.Text)
        ComboBox4.Items.Add(Principale.IVA3.Text)
        ComboBox4.Items.Add(Principale.IVA4.Text)
        ' With SelectionStart at 0 this picks index 3, the fourth rate.
        ComboBox4.SelectedIndex = ComboBox4.SelectionStart + 3
    End Sub

    ''' <summary>
    ''' On Error Resume Next lets any failure skip to the next line. If a read fails, conta keeps
    ''' its default of 0 and ModuloROL becomes 0.
    ''' </summary>
    Private Sub ControllaROL()
        On Error Resume Next

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim cmdROL As OleDbCommand
        Dim dtrROL As OleDbDataReader
        Dim cmdCheck As OleDbCommand
        Dim sSQL
        Dim MyDbRead As OleDbDataReader
        sSQL = "SELECT Sblocco FROM DatiSoftware WHERE ID=0"
        cmdROL = New OleDbCommand(sSQL, objConnection)
        MyDbRead = cmdROL.ExecuteReader
        MyDbRead.Read()
        Dim Sblocco As String = MyDbRead(0)
        MyDbRead.Close()

        Dim conta As Int32
        sSQL = "SELECT Count(*) FROM Table19 WHERE (CODICE='ROL' AND CampoA2='B') and Note2=?"
        cmdCheck = New OleDbCommand(sSQL, objConnection)
        ' The value compared with Note2 is Sblocco followed by a fixed suffix.
        cmdCheck.Parameters.AddWithValue("@Note2", Sblocco & "MMS")
        dtrROL = cmdCheck.ExecuteReader
        dtrROL.Read()
        conta = dtrROL(0)
        dtrROL.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' Only exactly one matching row sets ModuloROL to 1. Zero rows, or two or more, give 0.
        If conta = 1 Then
            ModuloROL = 1
        Else
            ModuloROL = 0
        End If
    End Sub

    ''' <summary>
    ''' Loads supplier names into ComboBox2 and their IDs into FornitoriID. FornitoriID(Riga)
    ''' matches the combo index when ComboBox2 starts empty, because Add appends at the end.
    ''' </summary>
    Private Sub riempiCombo()
        On Error GoTo Exit_Err

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim objCommand As OleDbCommand
        Dim objReader As OleDbDataReader
        Dim conta
        Dim STRSQL As String
        STRSQL = "SELECT count(*) FROM Fornitori"

        objCommand = New OleDbCommand(STRSQL, objConnection)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        conta = objReader(0)
        objReader.Close()

        If conta > 0 Then
            Dim Valore As Integer
            STRSQL = "SELECT * FROM Fornitori"
            ' Sizes the array to the count, e.g. 5 suppliers give indices 0 to 4.
            ReDim FornitoriID(conta - 1)

            Dim objCommand2 As OleDbCommand
            Dim dtrT As OleDbDataReader
            objCommand2 = New OleDbCommand(STRSQL, objConnection)
            dtrT = objCommand2.ExecuteReader()
            For Riga As Integer = 0 To conta - 1
                dtrT.Read()
                Valore = ComboBox2.Items.Add(dtrT(1).ToString)
                Dim TrimmedString As String

                TrimmedString = Valore.ToString.TrimEnd(" ")
                TrimmedString.TrimStart(" ")
                FornitoriID(Riga) = dtrT(0)
            Next
            dtrT.Close()
        Else
            ' With no suppliers the combo is disabled and shows a placeholder. FornitoriID is not
            ' resized.
            ComboBox2.Enabled = False
            ComboBox2.Text = "Nessun Fornitore"
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Exit_Err:
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path As String = String.Concat(Application.StartupPath, "\Error.log")
            Dim errore As String() = New String() {Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute, " - Error Number: ", Err.Number, " Line:", Erl, " in Form ", Me.Name.ToString, " - Descrizione Tecnica: ", Err.Description, vbNewLine}
            File.AppendAllText(path, String.Concat(errore))
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Fills ComboBox1 with every warehouse except the one named ecommerce, sorted by Nome.
    ''' MAGAZZINO(I) holds the ID of item I. With no warehouse, the user is offered to create one.
    ''' </summary>
    Private Sub riempicombomagazzini()
        ComboBox1.Items.Clear()
        Dim sSQL As String

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim objCommand As OleDbCommand
        Dim objReader As OleDbDataReader
        Dim conta As Integer
        sSQL = "SELECT count(*) FROM Magazzino WHERE Nome<>'ecommerce'"

        objCommand = New OleDbCommand(sSQL, objConnection)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        conta = objReader(0)
        objReader.Close()
        If conta > 0 Then
            ComboBox1.Enabled = True
            ComboBox1.Text = ""
            sSQL = "SELECT ID,Nome FROM Magazzino WHERE Nome<>'ecommerce' ORDER BY Nome"
            ' Sized from the same filtered count, so array and items line up.
            ReDim MAGAZZINO(conta - 1)
            Dim OleDbComm As OleDbCommand = New OleDbCommand(sSQL, objConnection)
            Dim OleDbRead As OleDbDataReader = OleDbComm.ExecuteReader

            For I = 0 To conta - 1
                OleDbRead.Read()
                ComboBox1.Items.Add(OleDbRead(1))
                MAGAZZINO(I) = OleDbRead(0)
            Next
            OleDbRead.Close()
            ' With no text typed, SelectionStart is 0, so the first warehouse is preselected.
            ComboBox1.SelectedIndex = ComboBox1.SelectionStart
        Else
            ComboBox1.Enabled = False
            ComboBox1.Text = "Nessun magazzino"
            MsgBox("Prima di poter caricare la merce" & vbCr & "bisogna inserire almeno un magazzino.", vbInformation)
            ' chiudi is set to 1 whenever no warehouse exists, whatever the user answers next.
            chiudi = 1
            Dim risposta As Integer = MsgBox("Si desidera inserire ora un magazzino?", vbYesNo)
            ' Yes opens InsMagazzino inside Principale and minimizes this form. No disables
            ' TextBox1, so no barcode can be entered.
            If risposta = vbYes Then
                InsMagazzino.MdiParent = Principale
                InsMagazzino.Show()
                Me.WindowState = FormWindowState.Minimized
            Else
                TextBox1.Enabled = False
            End If
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

    ''' <summary>
    ''' Barcode mode: TextBox1 takes input, TextBox2 is locked and Button4 is shown. Leaving this
    ''' mode hides Button4.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        If RadioButton1.Checked Then
            TextBox1.Enabled = True
            TextBox2.Enabled = False
            TextBox1.Focus()
            Button4.Visible = True
        Else
            Button4.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Internal-code mode: the reverse of RadioButton1, with focus moved to TextBox2.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked Then
            TextBox2.Enabled = True
            TextBox1.Enabled = False
            TextBox2.Focus()
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        canc()
    End Sub

    ''' <summary>
    ''' Restores the empty form. The prices are set to the literal "0,00" that Button1_Click
    ''' compares against.
    ''' </summary>
    Private Sub canc()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = "0,00"
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox7.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = "0,00"
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
        TextBox13.Text = "0"
        TextBox14.Text = "0"
        TextBox26.Text = ""

        Try
            ' With an empty ComboBox1, index 0 raises an exception, which is ignored on purpose.
            ComboBox1.SelectedIndex = 0
        Catch ex As Exception

        End Try

        ' Unchecking first makes sure CheckedChanged fires even if the button was already checked,
        ' so TextBox1 is re-enabled and focused.
        RadioButton1.Checked = False
        RadioButton1.Checked = True
        PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
        TextBoxImg.Text = ""
        TextBox16.Text = ""
        TextBox17.Text = ""
        DataGridView1.Rows.Clear()
    End Sub

    ''' <summary>
    ''' Like canc, but keeps the barcode, the warehouse and the entry mode. It sets TextBox13 to ""
    ''' instead of "0".
    ''' </summary>
    Private Sub canc2()
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = "0,00"
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox7.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = "0,00"
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
        TextBox13.Text = ""
        TextBox26.Text = ""
        TextBox16.Text = ""
        TextBox17.Text = ""
        DataGridView1.Rows.Clear()
        PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
        TextBoxImg.Text = ""
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        If TextBox2.Text <> "" Then
            ' Assigning the trimmed text raises TextChanged again. The repeat stops once no
            ' leading space remains.
            TextBox2.Text = TextBox2.Text.TrimStart(" ")
        Else
            ' Only when both code boxes are empty are the detail fields locked and Button1
            ' re-evaluated.
            If TextBox1.Text = "" Then
                disattivasecondostep()
                provabottone()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enables both code boxes and all detail fields. disattivasecondostep locks the same detail
    ''' fields but leaves the code boxes alone.
    ''' </summary>
    Private Sub attivasecondostep()
        TextBox1.Enabled = True
        TextBox2.Enabled = True
        TextBox3.Enabled = True
        TextBox4.Enabled = True
        TextBox5.Enabled = True
        TextBox6.Enabled = True
        TextBox7.Enabled = True
        TextBox8.Enabled = True
        TextBox9.Enabled = True
        TextBox10.Enabled = True
        TextBox11.Enabled = True
        TextBox12.Enabled = True
        TextBox13.Enabled = True
        TextBox26.Enabled = True
        DateTimePicker1.Enabled = True
    End Sub

    Private Sub disattivasecondostep()
        TextBox3.Enabled = False
        TextBox4.Enabled = False
        TextBox5.Enabled = False
        TextBox6.Enabled = False
        TextBox7.Enabled = False
        TextBox8.Enabled = False
        TextBox9.Enabled = False
        TextBox10.Enabled = False
        TextBox11.Enabled = False
        TextBox12.Enabled = False
        TextBox13.Enabled = False
        TextBox26.Enabled = False
        DateTimePicker1.Enabled = False
    End Sub

    Private Sub provabottone()
        Dim Quantita As Object = TextBox13.Text
        ' An empty quantity counts as "0" so Int does not fail on "".
        If TextBox13.Text = "" Then Quantita = "0"
        ' And binds tighter than Or. Button1 is enabled by (warehouse text, quantity > 0, enabled
        ' combo and a non-blank barcode) or by (TextBox2 filled and combo enabled). For example,
        ' TextBox2 "ABC" with quantity 0 still enables it.
        If (ComboBox1.Text <> "" And Int(Quantita) > 0) And ComboBox1.Enabled = True And ComboBox1.Text <> "" And TextBox1.Text.TrimEnd(" ").Length <> 0 Or (TextBox2.Text <> "" And ComboBox1.Enabled = True) Then
            Button1.Enabled = True
        Else
            Button1.Enabled = False
        End If
    End Sub

    Private Sub TextBox13_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox13.KeyPress
        ' Lets through digits and Backspace (code 8, equal to Keys.Back). Every other key,
        ' including separators, is discarded.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = Keys.Back Then
            e.Handled = True
        End If
    End Sub

    Private Sub SaveImg()
        ' Without an image path there is nothing to copy or store.
        If TextBoxImg.Text = "" Then Exit Sub
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' The target is PercorsoDati\Item\<barcode><extension of the source path>.
        ' Example: "C:\foto\a.jpg" with barcode 8001 gives "...\Item\8001.jpg".
        Dim PercorsoNuovaImg As String = Principale.PercorsoDati + "\Item\" + TextBox1.Text + Path.GetExtension(TextBoxImg.Text)
        ' Copies only when the source is not already the target, overwriting any existing file.
        If TextBoxImg.Text <> PercorsoNuovaImg Then
            File.Copy(TextBoxImg.Text, PercorsoNuovaImg, True)
        End If

        Dim sSQL As String
        ' The row is picked by the ID in TextBox15, bound to the positional ? placeholder.
        sSQL = "UPDATE Merce SET Immagine='" & PercorsoNuovaImg.Replace("'", "''") & "' WHERE ID=?"

        Dim cmdSave As OleDbCommand
        Dim dtaSave As OleDbDataAdapter

        cmdSave = New OleDbCommand(sSQL, objConnection)
        cmdSave.Parameters.AddWithValue("@ID", TextBox15.Text)
        dtaSave = cmdSave.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Checks barcode, identifier and prices, then runs the save chain in a fixed order. SaveImg
    ''' must run before canc, because canc clears TextBox1 and TextBoxImg, which SaveImg uses.
    ''' CALCOLASTATICO runs only when controlloDUE_ZERO is 1.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If TextBox1.Text = "" Then
            MsgBox("Nessun Codice a Barre indicato.", 48)
            Exit Sub
        End If
        ' An identifier is required when the grid has rows but neither TextBox16 nor TextBox17 is
        ' filled.
        If TextBox16.Text = "" And DataGridView1.RowCount > 0 And TextBox17.Text = "" Then
            MsgBox("Selezionare L'identificativo dalla tabella!", 48)
            Exit Sub
        End If
        ' Matches the literal "0,00" only, so "0" or "0.00" skips the prompt. Answering No leaves
        ' the form as it is.
        If TextBox4.Text = "0,00" Or TextBox9.Text = "0,00" Then
            If MsgBox("Prezzo d'acquisto e/o prezzo di vendita pari a €0,00." & vbCr & "Caricare ugualmente?", vbYesNo) = vbYes Then
                If ComboBox1.Text <> "" Then
                    controlloCODEST()
                    controlloCODINT()
                    caricamerce()
                    SaveImg()
                    caricaMateriale()
                    movimento()
                    If controlloDUE_ZERO = 1 Then
                        CALCOLASTATICO()
                    End If
                    calcolagiacenza()
                    ' Cleared here, then set back to "0" by canc.
                    TextBox13.Text = ""
                    MsgBox("La merce è stata caricata.")
                    canc()
                    TextBox1.Focus()
                    ' Refreshes the barcode print queue only when that form is open.
                    If CodaStampaCodBar.Visible = True Then
                        CodaStampaCodBar.caricaLISTA()
                    End If
                Else
                    MsgBox("Nessun Magazzino di destinazione specificato!", 48)
                End If
            End If
        Else
            ' Same chain as the confirmed zero-price branch, run without asking.
            If ComboBox1.Text <> "" Then
                controlloCODEST()
                controlloCODINT()
                caricamerce()
                SaveImg()
                caricaMateriale()
                movimento()
                If controlloDUE_ZERO = 1 Then
                    CALCOLASTATICO()
                End If
                calcolagiacenza()
                TextBox13.Text = ""
                MsgBox("La merce è stata caricata.")
                canc()
                TextBox1.Focus()
                If CodaStampaCodBar.Visible = True Then
                    CodaStampaCodBar.caricaLISTA()
                End If
            Else
                MsgBox("Nessun Magazzino di destinazione specificato!", 48)
            End If
        End If
    End Sub

End Class
