' Fills the form's dropdowns and runs the save sequence for one goods-receipt line. The dropdowns
' come from VAT rates on Principale and from the Materiale, TipologieMerce, Fornitori and
' Magazzino tables. Each database filler opens the shared objConnection if it is closed, runs a
' COUNT(*) query, reads exactly that many rows from a second query and then closes the connection.
' The warehouse and supplier fillers also fill the arrays MAGAZZINO and FornitoriID, whose indexes
' match the combo item positions. Radio buttons and the step helpers switch the entry fields on
' and off, and provabottone decides whether Button1 can be pressed. Button1_Click checks the
' inputs, calls the save steps in a fixed order and ends with canc, which clears the form and
' reloads the warehouse and supplier combos.
Imports System.IO

Partial Public Class CaricoMerceConFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' provabottone accepts a TextBox1 code of this length, 13; a length of 12 is also accepted
    ''' there.
    ''' </summary>
    Dim LUNGHEZZA As Integer = 13
    ''' <summary>
    ''' Warehouse IDs in the same order as the ComboBox1 items: MAGAZZINO(i) is the ID of item i.
    ''' riempicombomagazzini rebuilds it.
    ''' </summary>
    Dim MAGAZZINO As Integer()
    ''' <summary>
    ''' riempicombomagazzini sets this to 1 when no warehouse exists.
    ''' </summary>
    Dim chiudi As Integer
    ''' <summary>
    ''' Supplier IDs by ComboBox2 item position, filled by riempiCombo.
    ''' </summary>
    Dim FornitoriID As Object()
    ''' <summary>
    ''' After the save steps, Button1_Click calls CALCOLASTATICO only when this equals 1.
    ''' </summary>
    Dim controlloDUE_ZERO As Integer

    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Adds the four VAT rates from Principale to both ComboBox6 and ComboBox8, in the same order
    ''' in each.
    ''' </summary>
    Private Sub riempiiva()
        ComboBox6.Items.Add(Principale.IVA1.Text)
        ComboBox6.Items.Add(Principale.IVA2.Text)
        ComboBox6.Items.Add(Principale.IVA3.Text)
        ComboBox6.Items.Add(Principale.IVA4.Text)
        ComboBox8.Items.Add(Principale.IVA1.Text)
        ComboBox8.Items.Add(Principale.IVA2.Text)
        ComboBox8.Items.Add(Principale.IVA3.Text)
        ComboBox8.Items.Add(Principale.IVA4.Text)
        ' The index is SelectionStart + 3, so with the caret at 0 the fourth rate (IVA4) is
        ' selected.
        ComboBox8.SelectedIndex = ComboBox8.SelectionStart + 3
        ComboBox6.SelectedIndex = ComboBox6.SelectionStart + 3

    End Sub

    ''' <summary>
    ''' Loads the CodEsterno of every Materiale row into ComboBox5.
    ''' </summary>
    Private Sub riempicodici()
        ' On any error control jumps to routineERR, which closes the connection, shows a message
        ' and appends to Error.log.
        On Error GoTo routineERR


        ComboBox5.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Query As String = "SELECT count(*) FROM Materiale"
        Dim command As New OleDb.OleDbCommand(Query, objConnection)
        Dim dataReader As OleDb.OleDbDataReader = command.ExecuteReader()
        dataReader.Read()
        Dim quanti As Integer
        quanti = dataReader.Item(0)
        dataReader.Close()
        ' The count sets the loop bound, so the second query must return at least that many rows.
        ' If it returns fewer, Read fails and Item raises an error, which sends control to
        ' routineERR.
        If quanti > 0 Then
            Query = "SELECT CodEsterno FROM Materiale"
            Dim command2 As New OleDb.OleDbCommand(Query, objConnection)
            Dim dataReader2 As OleDb.OleDbDataReader = command2.ExecuteReader()
            For i As Integer = 0 To quanti - 1
                dataReader2.Read()
                ComboBox5.Items.Add(dataReader2.Item(0))
            Next
            dataReader2.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
routineERR:
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str$(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim pathFile As String = Application.StartupPath + "\Error.log"
            IO.File.AppendAllText(pathFile, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        End If
    End Sub

    ''' <summary>
    ''' Fills ComboBox3 with column 1 of TipologieMerce, sorted by Tipologia in descending order. It
    ''' then selects an item, copies it to TextBox12 and shows that type's four attribute columns in
    ''' the labels.
    ''' </summary>
    Private Sub RiempiComboTipologie()
        ComboBox3.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Query As String = "SELECT count(*) FROM TipologieMerce"
        Dim command As New OleDb.OleDbCommand(Query, objConnection)
        Dim dataReader As OleDb.OleDbDataReader = command.ExecuteReader()
        dataReader.Read()
        Dim quanti As Integer
        quanti = dataReader.Item(0)
        dataReader.Close()
        Query = "SELECT * FROM TipologieMerce ORDER BY Tipologia DESC"
        command = New OleDb.OleDbCommand(Query, objConnection)
        dataReader = command.ExecuteReader()
        For i As Integer = 0 To quanti - 1
            dataReader.Read()

            ComboBox3.Items.Add(dataReader.Item(1))
        Next
        dataReader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()

        End If
        ' With the caret at 0 this selects the first item, which is the highest Tipologia.
        ComboBox3.SelectedIndex = ComboBox3.SelectionStart
        TextBox12.Text = ComboBox3.Text

        ' An empty selection skips the detail lookup and leaves the labels as they are.
        If TextBox12.Text = "" Then
            Exit Sub
        Else
            Dim dimensione As String = ""
            Dim colore As String = ""
            Dim attribuito1 As String = ""
            Dim attribuito2 As String = ""
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If


            ' OleDb parameters are bound by position, so the "?" name is ignored and only the
            ' order of AddWithValue calls matters.
            Query = "SELECT * FROM TipologieMerce WHERE Tipologia=?"
            command = New OleDb.OleDbCommand(Query, objConnection)
            command.Parameters.AddWithValue("?", ComboBox3.Text)
            Dim dataReader2 As OleDb.OleDbDataReader = command.ExecuteReader()
            dataReader2.Read()
            ' Columns 2 to 5 of the matching row go to Label5, Label6, Label10 and Label11, in
            ' that order.
            dimensione = dataReader2.Item(2)
            colore = dataReader2.Item(3)
            attribuito1 = dataReader2.Item(4)
            attribuito2 = dataReader2.Item(5)
            dataReader2.Close()
            Label5.Text = dimensione
            Label6.Text = colore
            Label10.Text = attribuito1
            Label11.Text = attribuito2
        End If
    End Sub

    ''' <summary>
    ''' Loads supplier names into ComboBox2 and their IDs into FornitoriID. Errors go to routineERR,
    ''' which shows a message and appends to Error.log.
    ''' </summary>
    Private Sub riempiCombo()
        On Error GoTo routineERR
        ComboBox2.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Query As String = "SELECT count(*) FROM Fornitori"
        Dim command As New OleDb.OleDbCommand(Query, objConnection)
        Dim dataReader As OleDb.OleDbDataReader = command.ExecuteReader()
        dataReader.Read()
        Dim quanti = dataReader.Item(0)
        dataReader.Close()

        If quanti > 0 Then
            Query = "SELECT ID,NomeMerce FROM Fornitori"
            ComboBox2.Items.Clear()
            ' The array is sized to the row count. Because the combo is cleared first, the item
            ' added for row div gets index div, so FornitoriID(k) is the ID of combo item k.
            ReDim FornitoriID(quanti - 1)
            Dim command2 As New OleDb.OleDbCommand(Query, objConnection)
            Dim dataReader2 As OleDb.OleDbDataReader = command2.ExecuteReader()
            Dim div As Integer
            For div = 0 To quanti - 1
                dataReader2.Read()
                Dim k As Integer = ComboBox2.Items.Add(dataReader2.Item(1).ToString)
                Dim a As String = k.ToString
                a.TrimEnd(" ")
                a.TrimStart(" ")
                FornitoriID(div) = dataReader2.Item(0)

            Next
            dataReader2.Close()
        Else
            ' With no suppliers the combo is disabled and shows placeholder text instead of an
            ' item.
            ComboBox2.Enabled = False
            ComboBox2.Text = "Nessun Fornitore"

        End If


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
routineERR:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str$(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim pathFile As String = Application.StartupPath + "\Error.log"
            IO.File.AppendAllText(pathFile, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        End If
    End Sub

    ''' <summary>
    ''' Loads warehouses ordered by Nome into ComboBox1 and their IDs into MAGAZZINO, then selects
    ''' the first one.
    ''' </summary>
    Private Sub riempicombomagazzini()
        ComboBox1.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Query As String = "SELECT count(*) FROM Magazzino"
        Dim command As New OleDb.OleDbCommand(Query, objConnection)
        Dim dataReader As OleDb.OleDbDataReader = command.ExecuteReader()
        dataReader.Read()
        Dim quanti As Integer
        quanti = dataReader.Item(0)
        dataReader.Close()
        If quanti > 0 Then
            ComboBox1.Enabled = True
            ComboBox1.Text = ""
            Query = "SELECT ID,Nome FROM Magazzino ORDER BY Nome"
            ReDim MAGAZZINO(quanti - 1)
            Dim command2 As New OleDb.OleDbCommand(Query, objConnection)
            Dim dataReader2 As OleDb.OleDbDataReader = command2.ExecuteReader()
            For i As Integer = 0 To quanti - 1
                dataReader2.Read()
                ComboBox1.Items.Add(dataReader2.Item(1))
                MAGAZZINO(i) = dataReader2.Item(0)
            Next
            dataReader2.Close()
            ComboBox1.SelectedIndex = 0
        Else
            ComboBox1.Enabled = False
            ComboBox1.Text = "Nessun magazzino"
            MsgBox("Prima di poter caricare la merce" & vbCr & "bisogna inserire almeno un magazzino.", vbInformation)
            chiudi = 1
            If MsgBox("Si desidera inserire ora un magazzino?", vbYesNo) = vbYes Then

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
    ''' Checking RadioButton1 moves entry to TextBox1 and shows Button4. Unchecking it only hides
    ''' Button4.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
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
    ''' Mirrors RadioButton1 for TextBox2. Button4 is left alone here because RadioButton1's handler
    ''' hides it when that button is unchecked.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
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
    ''' Returns the form to its start state. Prices become "0,00", with a comma decimal that matches
    ''' the zero-price check in Button1_Click. Warehouses and suppliers are reloaded from the
    ''' database.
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
        riempicombomagazzini()
        riempiCombo()
        If ComboBox1.Items.Count > 0 Then
            ComboBox1.SelectedIndex = 0
        End If
        ' Setting False and then True makes sure CheckedChanged runs with Checked True, even when
        ' the button was already checked. That enables and focuses TextBox1 and shows Button4.
        RadioButton1.Checked = False
        RadioButton1.Checked = True
        PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
        TextBoxImg.Text = ""
        TextBox33.Text = ""
        TextBox35.Text = ""
        DataGridView2.Rows.Clear()
    End Sub

    ''' <summary>
    ''' Clears the item fields like canc but keeps TextBox1, the combos and the radio state. It sets
    ''' TextBox13 to empty instead of "0".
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
        TextBox33.Text = ""
        TextBox35.Text = ""
        DataGridView2.Rows.Clear()
        PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
        TextBoxImg.Text = ""

    End Sub

    ''' <summary>
    ''' Assigning the trimmed text raises TextChanged again with the trimmed value. For example, "
    ''' " trims to "", and on re-entry, if TextBox1 is also empty, the detail fields are disabled
    ''' and Button1 is re-checked.
    ''' </summary>
    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        If Not TextBox2.Text = "" Then
            TextBox2.Text = TextBox2.Text.TrimStart(" ")
        Else
            If TextBox1.Text = "" Then
                disattivasecondostep()
                provabottone()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enables TextBox1 and TextBox2 as well as the detail fields. disattivasecondostep leaves
    ''' those two as they are, so a code can still be typed.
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

    ''' <summary>
    ''' Enables Button1 from the quantity in TextBox13, the warehouse combo and the code fields.
    ''' </summary>
    Private Sub provabottone()
        Dim provanumero As String = TextBox13.Text

        ' A blank quantity is treated as "0", so it passes IsNumeric but fails every "> 0" test.
        If TextBox13.Text = "" Then
            provanumero = "0"

        End If
        If IsNumeric(provanumero) Then
            ' And binds tighter than Or, so this reads as (quantity > 0, warehouse chosen and
            ' enabled, and a 13-character TextBox1) Or (a 12-character TextBox1) Or (TextBox2 not
            ' empty and ComboBox1 enabled). For example, a 12-character code enables Button1 even
            ' when the quantity is 0.
            If Int(provanumero) > 0 And Not ComboBox1.Text = "" And Int(provanumero) > 0 And ComboBox1.Enabled And Not ComboBox1.Text = "" And TextBox1.Text.Length = LUNGHEZZA Or TextBox1.Text.Length = 12 Or Not TextBox2.Text = "" And ComboBox1.Enabled Then
                Button1.Enabled = True
            Else
                Button1.Enabled = False
            End If
        Else
            Button1.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Only digits and Backspace (character code 8) reach TextBox13. Setting e.Handled to True
    ''' drops any other key.
    ''' </summary>
    Private Sub TextBox13_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox13.KeyPress
        If (Not IsNumeric(e.KeyChar)) And (Not Asc(e.KeyChar) = 8) Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Copies the chosen image to PercorsoDati\Item, naming it after the TextBox1 code with the
    ''' original extension. It then stores that path in Merce.Immagine for the ID in TextBox15.
    ''' </summary>
    Private Sub SaveImg()
        If TextBoxImg.Text = "" Then
            Exit Sub
        End If
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        If TextBoxImg.Text = "" Then Exit Sub
        ' The copy keeps the extension of the chosen path: "x.png" gives ".png", "x.jpeg" ".jpeg".
        Dim newpath As String = Principale.PercorsoDati & "\Item\" & TextBox1.Text & Path.GetExtension(TextBoxImg.Text)
        ' The copy is skipped when the image already sits at the target path, because File.Copy
        ' onto the same file raises an error. True allows an older file for the same code to be
        ' overwritten.
        If Not TextBoxImg.Text = newpath Then
            File.Copy(TextBoxImg.Text, newpath, True)
        End If
        Dim popolazione = "UPDATE Merce SET Immagine=? WHERE ID=?"
        Dim command As New OleDb.OleDbCommand(popolazione, objConnection)
        command.Parameters.AddWithValue("?", newpath)
        command.Parameters.AddWithValue("?", TextBox15.Text)
        ' ExecuteScalar runs the UPDATE. The value it returns is not used for anything else.
        Dim adapter As OleDb.OleDbDataAdapter = command.ExecuteScalar()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Checks the inputs in order: identifier choice, VAT rate, quantity, type, prices and
    ''' warehouse. It then runs the save steps.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' When the identifier grid (DataGridView2) has rows, one must be picked so that
        ' TextBox33 or TextBox35 is filled.
        If TextBox33.Text = "" And DataGridView2.RowCount > 0 And TextBox35.Text = "" Then
            MsgBox("Selezionare L'identificativo dalla tabella!", vbExclamation)
            Exit Sub
        End If

        ' The VAT rate must parse as a number. For example, "22" passes, while "" or a text label
        ' stops the save.
        If ComboBox8.Text = "" Or Not IsNumeric(ComboBox8.Text) Then
            MsgBox("E' necessario inserire un'aliquota iva di riferimento valida.", vbExclamation)
            Exit Sub
        End If

        ' A blank quantity counts as no quantity.
        If TextBox13.Text <> "" AndAlso Int(TextBox13.Text) > 0 Then
            If TextBox12.Text = "" AndAlso MsgBox("Attenzione. Si consiglia di selezionare una TIPOLOGIA di merce prima di procedere." & vbCr & "Procedere ugualmente?", vbYesNo) <> vbYes Then
                Exit Sub
            End If
            ' When either price is "0,00" the user must confirm. This branch runs the full save
            ' itself and then exits, so the block after it only runs when both prices are
            ' non-zero.
            If TextBox4.Text = "0,00" Or TextBox9.Text = "0,00" Then
                If MsgBox("Prezzo d'acquisto e/o prezzo di vendita pari a €0,00." & vbCr & "Caricare ugualmente?", vbYesNo) <> vbYes Then
                    Exit Sub
                End If
                If Not ComboBox1.Text = "" Then
                    ' The save steps run in this order. SaveImg must come before canc, because
                    ' canc clears TextBoxImg and TextBox1, which SaveImg reads.
                    controlloCODEST()
                    controlloCODINT()
                    caricamerce()
                    SaveImg()
                    caricaMateriale()
                    movimento()
                    InsRigaFattura()

                    If controlloDUE_ZERO = 1 Then
                        CALCOLASTATICO()
                    End If
                    calcolagiacenza()
                    ' TextBox13 is emptied here, and canc then sets it to "0".
                    TextBox13.Text = ""
                    MsgBox("La merce è stata caricata.", vbOKOnly)
                    canc()



                    TextBox1.Focus()

                Else
                    MsgBox("Nessun Magazzino di destinazione specificato!", vbExclamation)
                    Exit Sub
                End If
                Exit Sub
            End If

            ' Same save sequence as the zero-price branch above, reached when both prices are
            ' non-zero.
            If Not ComboBox1.Text = "" Then

                controlloCODEST()
                controlloCODINT()
                caricamerce()
                SaveImg()
                caricaMateriale()
                movimento()

                InsRigaFattura()

                If controlloDUE_ZERO = 1 Then
                    CALCOLASTATICO()
                End If
                calcolagiacenza()

                TextBox13.Text = ""
                MsgBox("La merce è stata caricata.", vbOKOnly)
                canc()
                TextBox1.Focus()

            Else
                MsgBox("Nessun Magazzino di destinazione specificato!", vbExclamation)
                Exit Sub

            End If
        Else
            ' Reached when the quantity is blank or 0.
            MsgBox("Inserire una quantità da caricare maggiore di 0!", vbExclamation)
        End If

    End Sub

End Class
