' Handles loading goods into a warehouse from this form. On Load it reads the module flag, then
' fills the warehouse, supplier and VAT lists, and on Shown it reads the flag that enables the
' stock table. Button1_Click runs the save chain in a fixed order, then clears the form with canc.
' ricercalistino2 and riempicampi2 copy an existing item's data into the fields. Each database
' method opens the shared objConnection when it is closed and closes it again, and handled errors
' are shown and appended to Error.log in the program folder.
Imports MySql.Data.MySqlClient
Imports System.Data.Odbc
Imports MySql.Data
Imports System.IO
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop

Partial Public Class zCaricoMerce
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Warehouse IDs held in the same order as the ComboBox1 items, so combo index i maps to
    ''' MAGAZZINO(i). Filled by riempicombomagazzini.
    ''' </summary>
    Dim MAGAZZINO() As Integer
    ''' <summary>
    ''' Set to 1 by riempicombomagazzini when the Magazzino table has no rows.
    ''' </summary>
    Dim chiudi As Integer
    ''' <summary>
    ''' Supplier IDs held in the same order as the names that riempiCombo adds to ComboBox2.
    ''' </summary>
    Dim FornitoriID() As Object
    ''' <summary>
    ''' Set to 1 by controllo2_0 when exactly one '2.0' row exists. Button1_Click calls
    ''' CALCOLASTATICO only when this is 1.
    ''' </summary>
    Dim controlloDUE_ZERO As Integer
    ''' <summary>
    ''' Set to 1 or 0 by ControllaROL on Load.
    ''' </summary>
    Dim ModuloROL As Integer

    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button

    ''' <summary>
    ''' Counts Merce rows with the internal code in TextBox2 and calls riempicampi2 only when there
    ''' is at least one, so an unknown code leaves the fields unchanged.
    ''' </summary>
    Private Sub ricercalistino2()
        On Error GoTo Err_ricercalistino2


        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim sql As String
        Dim objCommand2 As MySqlCommand
        Dim objReader2 As MySqlDataReader
        Dim numerorecord As Integer

        sql = "SELECT count(*) FROM Merce WHERE CODINT=@CODINT"

        objCommand2 = New MySqlCommand(sql, objConnection)
        objCommand2.Parameters.AddWithValue("@CODINT", TextBox2.Text)
        objReader2 = objCommand2.ExecuteReader
        objReader2.Read()

        numerorecord = CInt(objReader2.Item(0))
        objReader2.Close()

        If numerorecord > 0 Then
            riempicampi2()
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

' The normal path falls through to this label. The error path reaches it through Resume, which
' also clears Err.
Exit_Err_ricercalistino2:
        Exit Sub
Err_ricercalistino2:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim FILE_NAME As String = Application.StartupPath & "\Error.log"
            Dim MsgErrore() As String = {Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbNewLine}
            File.AppendAllText(FILE_NAME, (String.Concat(MsgErrore)))
            Resume Exit_Err_ricercalistino2
        Else
            GoTo Exit_Err_ricercalistino2
        End If
    End Sub


    ''' <summary>
    ''' Fills the detail fields from the first Merce row that has the internal code in TextBox2,
    ''' including the barcode and image. It does this only when no item already has the barcode in
    ''' TextBox1, so a barcode that is already known is never overwritten.
    ''' </summary>
    Private Sub riempicampi2()
        On Error GoTo Err_riempicampi2
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sql As String
        Dim objCommand2 As MySqlCommand
        Dim objReader2 As MySqlDataReader
        Dim numerorecord
        Dim multistring As String

        ' With TextBox16 blank the filter becomes the literal "1", which MySQL treats as true, so
        ' the barcode is matched across every MultiBC value. In that case the @MultiBC parameter
        ' is added but not referenced.
        If TextBox16.Text = "" Then
            multistring = "1"
        Else
            multistring = "MultiBC=@MultiBC"
        End If

        sql = "SELECT count(*) FROM Merce WHERE CODBAR=@CODBAR AND " & multistring

        objCommand2 = New MySqlCommand(sql, objConnection)
        objCommand2.Parameters.AddWithValue("@CODBAR", TextBox1.Text)
        objCommand2.Parameters.AddWithValue("@MultiBC", TextBox16.Text)
        objReader2 = objCommand2.ExecuteReader
        objReader2.Read()

        numerorecord = objReader2.Item(0)
        objReader2.Close()
        ' The empty Then branch means that when the barcode is found, the form is left as it is.
        If numerorecord > 0 Then
        Else

            sql = "SELECT * FROM Merce WHERE CODINT=@CODINT"

            Dim objCommand3 As New MySqlCommand(sql, objConnection)
            objCommand3.Parameters.AddWithValue("@CODINT", TextBox2.Text)
            Dim objReader3 As MySqlDataReader
            objReader3 = objCommand3.ExecuteReader()
            ' This expects at least one row. When the method is called from ricercalistino2, the
            ' count made there guarantees a row.
            objReader3.Read()

            ' Columns are read by position, so this depends on the Merce column order. Columns 3
            ' to 12 go to TextBox3 to TextBox12, 13 to 16 are the notes, 17 is the supplier, 1 is
            ' the barcode and 19 is the image path.
            TextBox3.Text = objReader3.Item(3).ToString
            TextBox4.Text = objReader3.Item(4).ToString
            TextBox5.Text = objReader3.Item(5).ToString
            TextBox6.Text = objReader3.Item(6).ToString
            TextBox7.Text = objReader3.Item(7).ToString
            TextBox8.Text = objReader3.Item(8).ToString
            TextBox9.Text = objReader3.Item(9).ToString
            TextBox10.Text = objReader3.Item(10).ToString
            TextBox11.Text = objReader3.Item(11).ToString
            TextBox12.Text = objReader3.Item(12).ToString
            ComboBox2.SelectedIndex = -1
            ComboBox2.SelectedItem = objReader3.Item(17).ToString
            ' Rejoins the four note columns into one text, the reverse of the 250-character split
            ' done in CALCOLASTATICO.
            TextBox26.Text = objReader3.Item(13).ToString & objReader3.Item(14).ToString & objReader3.Item(15).ToString & objReader3.Item(16).ToString
            TextBox1.Text = objReader3.Item(1).ToString
            TextBoxImg.Text = objReader3.Item(19).ToString
            If TextBoxImg.Text <> "" Then
                ' If the image cannot be loaded, control jumps to the handler before objReader3 is
                ' closed. The handler then closes the connection.
                PictureBoxImg.Load(TextBoxImg.Text)
            End If
            If ComboBox2.Text = "" Then
                ComboBox2.Text = objReader3.Item(17).ToString
            End If
            objReader3.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

Exit_Err_riempicampi2:
        Exit Sub
Err_riempicampi2:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim FILE_NAME As String = Application.StartupPath & "\Error.log"
            Dim MsgErrore() As String = {Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbNewLine}
            File.AppendAllText(FILE_NAME, (String.Concat(MsgErrore)))
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            Resume Exit_Err_riempicampi2
        Else
            GoTo Exit_Err_riempicampi2
        End If
    End Sub

    ''' <summary>
    ''' The order matters: the module flag is read first, then the two combos are filled. TextBox4
    ''' and Label4 are visible only when Principale.TextBox1 reads "Amministratore".
    ''' </summary>
    Private Sub zCaricoMerce_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ControllaROL()
        If Principale.TextBox1.Text <> "Amministratore" Then
            TextBox4.Visible = False
            Label4.Visible = False
        Else
            TextBox4.Visible = True
            Label4.Visible = True
        End If

        ' Checking RadioButton1 raises its CheckedChanged handler, which starts the form in
        ' barcode-entry mode.
        RadioButton1.Checked = True
        TextBox13.Text = "0"
        riempicombomagazzini()
        riempiCombo()
        riempiiva()
    End Sub

    ''' <summary>
    ''' Runs after Load, so the stock-table flag is read once the form is on screen.
    ''' </summary>
    Private Sub zCaricoMerce_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        controllo2_0()
    End Sub

    Private Sub controllo2_0()
        ' As in CaricoMerce: exactly one Table19 row '2.0' turns on the stock table (CALCOLASTATICO).
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim comando As New MySqlCommand("SELECT count(*) FROM Table19 WHERE CODICE='2.0'", objConnection)
        ' The count is compared with 1, so zero rows or two or more rows both give 0.
        If comando.ExecuteScalar() = 1 Then controlloDUE_ZERO = 1 Else controlloDUE_ZERO = 0
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Appends the four VAT rates held on Principale without clearing the list first, so it relies
    ''' on being called only once, from Load.
    ''' </summary>
    Private Sub riempiiva()
        ComboBox4.Items.Add(Principale.IVA1.Text)
        ComboBox4.Items.Add(Principale.IVA2.Text)
        ComboBox4.Items.Add(Principale.IVA3.Text)
        ComboBox4.Items.Add(Principale.IVA4.Text)
    End Sub


    ''' <summary>
    ''' With On Error Resume Next, any failing step is skipped. A failed count leaves numerorecord
    ''' at 0, so ModuloROL ends as 0 rather than raising an error.
    ''' </summary>
    Private Sub ControllaROL()
        On Error Resume Next


        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sql As Object
        Dim objCommand As MySqlCommand
        Dim objReader As MySqlDataReader

        Dim objCommand1 As MySqlCommand
        Dim objReader1 As MySqlDataReader
        Dim numerorecord As Integer
        Dim sblocco As String

        sql = "SELECT Sblocco FROM DatiSoftware WHERE ID=0"
        objCommand = New MySqlCommand(sql, objConnection)
        objReader = objCommand.ExecuteReader
        objReader.Read()

        sblocco = objReader(0)
        objReader.Close()

        sql = "SELECT Count(*) FROM Table19 WHERE (CODICE='ROL' AND CampoA2='B') and Note2=@Note2"


        objCommand1 = New MySqlCommand(sql, objConnection)
        ' Note2 must equal the Sblocco value with "MMS" added to the end. For example, Sblocco "X"
        ' matches Note2 "XMMS".
        objCommand1.Parameters.AddWithValue("@Note2", sblocco & "MMS")
        objReader1 = objCommand1.ExecuteReader
        objReader1.Read()

        numerorecord = objReader1(0)
        objReader1.Close()

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        ' Exactly one matching row is required. Two matching rows give 0, the same as none.
        If numerorecord = 1 Then
            ModuloROL = 1
            Exit Sub
        Else
            ModuloROL = 0
            Exit Sub
        End If

    End Sub


    ''' <summary>
    ''' Counts the suppliers, then reads exactly that many rows. For each row it adds the name in
    ''' column 1 to ComboBox2 and stores the ID in column 0 at the same index of FornitoriID. The
    ''' list is not cleared first.
    ''' </summary>
    Private Sub riempiCombo()
        On Error GoTo Err_riempiCombo
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim sql As String
        Dim objCommand2 As MySqlCommand
        Dim objReader2 As MySqlDataReader
        Dim numerorecord

        sql = "SELECT count(*) FROM Fornitori"

        objCommand2 = New MySqlCommand(sql, objConnection)
        objReader2 = objCommand2.ExecuteReader
        objReader2.Read()

        numerorecord = objReader2.Item(0)
        objReader2.Close()

        Dim i As Integer
        Dim idmerce As Integer

        If numerorecord > 0 Then
            sql = "SELECT * FROM Fornitori"
            ReDim FornitoriID(numerorecord - 1)

            Dim objCommand3 As New MySqlCommand(sql, objConnection)
            Dim objReader3 As MySqlDataReader
            objReader3 = objCommand3.ExecuteReader()

            ' Relies on the count still being right. If rows are missing when read, Read returns
            ' False, Item raises an error and control goes to Err_riempiCombo.
            For i = 0 To numerorecord - 1
                objReader3.Read()
                idmerce = ComboBox2.Items.Add(objReader3.Item(1).ToString)
                Dim oString As String = idmerce.ToString
                Dim TrimChars() As Char = {" "c}
                Dim s As String = oString.TrimEnd(TrimChars)
                Dim RemoveChars() As Char = {" "c}
                s.TrimStart(RemoveChars)
                FornitoriID(i) = objReader3.Item(0)
            Next i
            objReader3.Close()
        Else
            ' With no suppliers the combo is disabled and shows "Nessun Fornitore" as its text.
            ComboBox2.Enabled = False
            ComboBox2.Text = "Nessun Fornitore"
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

Exit_Err_riempiCombo:
        Exit Sub
Err_riempiCombo:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim FILE_NAME As String = Application.StartupPath & "\Error.log"
            Dim MsgErrore() As String = {Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbNewLine}
            File.AppendAllText(FILE_NAME, (String.Concat(MsgErrore)))
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            Resume Exit_Err_riempiCombo
        Else
            GoTo Exit_Err_riempiCombo
        End If
    End Sub

    ''' <summary>
    ''' Has no error handler, so a database error is passed up to the caller, which is Load in this
    ''' class.
    ''' </summary>
    Private Sub riempicombomagazzini()
        'RIEMPIE LA COMBO DEI MAGAZZINI PER IL CARICO DELLA MERCE
        ComboBox1.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim sql As String
        Dim objCommand8 As MySqlCommand
        Dim objReader8 As MySqlDataReader
        Dim numerorecord As Integer

        sql = "SELECT count(*) FROM Magazzino"

        objCommand8 = New MySqlCommand(sql, objConnection)
        objReader8 = objCommand8.ExecuteReader
        objReader8.Read()

        numerorecord = objReader8.Item(0)
        objReader8.Close()

        If numerorecord > 0 Then
            ComboBox1.Enabled = True
            ComboBox1.Text = ""
            sql = "SELECT ID,Nome FROM Magazzino ORDER BY Nome"
            ' The array is sized from the count, so MAGAZZINO and the combo items stay the same
            ' length.
            ReDim MAGAZZINO(numerorecord - 1)

            Dim objCommand As New MySqlCommand(sql, objConnection)
            Dim objReader As MySqlDataReader
            objReader = objCommand.ExecuteReader()

            Dim i As Integer

            For i = 0 To numerorecord - 1
                objReader.Read()
                ComboBox1.Items.Add(objReader(1))
                MAGAZZINO(i) = CInt(objReader(0))
            Next i
            objReader.Close()
            ' Selects the first warehouse by name, because the query orders by Nome.
            ComboBox1.SelectedIndex = 0
        Else
            ComboBox1.Enabled = False
            ComboBox1.Text = "Nessun magazzino"
            MsgBox("Prima di poter caricare la merce" & Chr(13) & "bisogna inserire almeno un magazzino.", MsgBoxStyle.Information)
            chiudi = 1
            ' Choosing Yes opens InsMagazzino inside Principale and minimizes this form. Choosing
            ' No disables barcode entry, so no goods can be loaded.
            If MsgBox("Si desidera inserire ora un magazzino?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' Visualizzo Inserimento Magazzino.
                InsMagazzino.MdiParent = Principale
                InsMagazzino.Show()
                Me.WindowState = FormWindowState.Minimized
            Else
                TextBox1.Enabled = False
            End If
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Switches to barcode mode: TextBox1 is enabled, TextBox2 is disabled, and Button4 is shown
    ''' only in this mode.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        If RadioButton1.Checked = True Then
            TextBox1.Enabled = True
            TextBox2.Enabled = False
            TextBox1.Focus()
            Button4.Visible = True
        Else
            Button4.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Switches to internal-code mode, the opposite of RadioButton1.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked = True Then
            TextBox2.Enabled = True
            TextBox1.Enabled = False
            TextBox2.Focus()
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        canc()
    End Sub

    ''' <summary>
    ''' Resets every entry to its default value. The prices are set to "0,00", the exact text
    ''' Button1_Click checks for, so a price left untouched triggers the zero-price confirmation.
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
            ' Setting SelectedIndex to 0 raises an error when ComboBox1 has no items, and the
            ' empty Catch ignores it.
            ComboBox1.SelectedIndex = 0
        Catch ex As Exception

        End Try
        ' Setting False and then True makes CheckedChanged fire even when the button was already
        ' checked. This re-enables TextBox1 and moves focus to it.
        RadioButton1.Checked = False
        RadioButton1.Checked = True
        PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
        TextBoxImg.Text = ""
        TextBox16.Text = ""
        TextBox17.Text = ""
        DataGridView1.Rows.Clear()
    End Sub

    ''' <summary>
    ''' Does the same as canc, but keeps the barcode in TextBox1, the chosen warehouse, TextBox14
    ''' and the radio mode. It also sets TextBox13 to "" instead of "0".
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

    ''' <summary>
    ''' Trims leading spaces from the internal code. Assigning the trimmed text raises this event
    ''' again, and the second pass finds nothing left to trim.
    ''' </summary>
    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        If TextBox2.Text <> "" Then  'codice interno
            TextBox2.Text = TextBox2.Text.TrimStart(" "c)
        Else
            ' When both code boxes are empty, the detail fields are locked and provabottone
            ' re-evaluates Button1.
            If TextBox1.Text = "" Then 'codice a barre
                disattivasecondostep()
                provabottone()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlocks both code boxes and every detail field that disattivasecondostep locks.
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

    ''' <summary>
    ''' Locks the detail fields but leaves TextBox1, TextBox2 and TextBox14 usable.
    ''' </summary>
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

    ''' <summary>
    ''' Enables Button1 when a load can proceed, based on the code boxes, the warehouse combo and
    ''' the quantity.
    ''' </summary>
    Private Sub provabottone()
        Dim tb13 As Object = TextBox13.Text
        If TextBox13.Text = "" Then
            ' A blank quantity is replaced by "0" so that Int does not fail on an empty string.
            tb13 = "0"
        End If
        Dim calc1
        ' calc1 is True only when a warehouse name is set, the quantity is above zero and
        ' ComboBox1 is enabled.
        calc1 = ((ComboBox1.Text = "") = False) And (Int(tb13) > 0) And (ComboBox1.Enabled = True) And ((ComboBox1.Text = "") = False)
        Dim str1 As String = TextBox1.Text
        ' And binds tighter than Or, so this reads as (calc1 And barcode not blank) Or (internal
        ' code not blank And combo enabled). For example, barcode "123" with quantity "0" leaves
        ' Button1 disabled, while an internal code "A" enables it even when the quantity is 0.
        If calc1 And ((str1.TrimEnd(" "c).Length = 0) = False) Or ((TextBox2.Text = "") = False) And (ComboBox1.Enabled = True) Then
            Button1.Enabled = True
        Else
            Button1.Enabled = False
        End If
    End Sub

    Private Sub TextBox13_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox13.KeyPress
        ' Lets through only digits and backspace, whose character code is 8. Every other key is
        ' discarded.
        If (Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Copies the chosen image to Principale.PercorsoDati\Item\, naming it after the barcode with
    ''' the source extension. For example, barcode 800123 and a .jpg source give
    ''' ...\Item\800123.jpg. It then saves that path in Merce.Immagine. A blank image path returns
    ''' before any connection is opened.
    ''' </summary>
    Private Sub SaveImg()
        If TextBoxImg.Text = "" Then Exit Sub
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim objCommand As MySqlCommand
        Dim objReader As MySqlDataAdapter
        Dim sql
        Dim str As String


        str = Principale.PercorsoDati & "\Item\" & TextBox1.Text & Path.GetExtension(TextBoxImg.Text)
        ' Skips the copy when the form already shows the stored file, so File.Copy is never asked
        ' to copy a file onto itself.
        If Not TextBoxImg.Text = str Then
            File.Copy(TextBoxImg.Text, str, True) '   aggiunta da caricoinventario lasciare attiva .7 copia img nella cartella Item
        End If

        sql = "UPDATE Merce SET " & "Immagine=@Immagine" & " WHERE ID=@ID"
        objCommand = New MySqlCommand(sql, objConnection)
        objCommand.Parameters.AddWithValue("@Immagine", str)
        ' Relies on TextBox15 holding the item's ID when this method is called.
        objCommand.Parameters.AddWithValue("@ID", TextBox15.Text)
        objReader = objCommand.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Saves the load when Button1 is clicked, running the checks and save steps in a fixed order.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' When the grid has rows but neither identifier box is set, the user must first pick an
        ' identifier from the table.
        If TextBox16.Text = "" And DataGridView1.RowCount > 0 And TextBox17.Text = "" Then
            MsgBox("Selezionare L'identificativo dalla tabella!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' A price still at "0,00" asks for confirmation. Answering No cancels the load with no
        ' further message.
        If TextBox4.Text = "0,00" Or TextBox9.Text = "0,00" Then
            If MsgBox("Prezzo d'acquisto e/o prezzo di vendita pari a €0,00." & Chr(13) & "Caricare ugualmente?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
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
                    ' Refreshes the barcode print queue list, but only when that form is open.
                    If CodaStampaCodBar.Visible Then CodaStampaCodBar.caricaLISTA()

                Else
                    MsgBox("Nessun Magazzino di destinazione specificato!", MsgBoxStyle.Exclamation)
                End If
            End If
        Else
            ' Runs the same sequence as the confirmed branch above, for loads with no zero price.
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
                If CodaStampaCodBar.Visible Then CodaStampaCodBar.caricaLISTA()
            Else
                MsgBox("Nessun Magazzino di destinazione specificato!", MsgBoxStyle.Exclamation)
            End If
        End If
    End Sub
End Class
