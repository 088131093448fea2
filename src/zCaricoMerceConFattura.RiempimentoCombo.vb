' Runs the goods-receipt form that loads stock against an invoice: it fills the VAT, code,
' supplier, warehouse and type combo boxes, switches between entry by TextBox1 and by TextBox2,
' and enables Button1 only when the entered data allows a load. Each database fill opens the
' shared objConnection if it is closed and counts rows with count(*). It then reads exactly that
' many rows with a second reader and closes the connection. Supplier and warehouse IDs go into the
' arrays FornitoriID and MAGAZZINO, index for index with the combo items. Button1_Click validates
' the input, runs a fixed chain of load steps, then calls canc, which clears the fields and
' reloads the combos.
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class zCaricoMerceConFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The connection string is built when the form instance is created, so later edits to
    ''' Principale's address, database, user or password text boxes do not affect this form until it
    ''' is recreated.
    ''' </summary>
    Private objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ' Listini is kept in the local Access file only.
    Private objConnection2 As New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' provabottone compares TextBox1's length with this value; a code of exactly 13 characters is
    ''' one of the conditions that enables Button1.
    ''' </summary>
    Dim LUNGHEZZA As Integer = 13
    ''' <summary>
    ''' Holds warehouse IDs in the same order as ComboBox1's items, which are sorted by Nome, so a
    ''' selected index maps to its ID.
    ''' </summary>
    Dim MAGAZZINO() As Integer
    ''' <summary>
    ''' riempicombomagazzini sets this to 1 when the Magazzino table has no rows.
    ''' </summary>
    Dim chiudi As Integer
    ''' <summary>
    ''' Holds supplier IDs in the same order the supplier names were added to ComboBox2.
    ''' </summary>
    Dim FornitoriID() As Object
    ''' <summary>
    ''' When it equals 1, Button1_Click calls CALCOLASTATICO after the invoice row is inserted.
    ''' </summary>
    Dim controlloDUE_ZERO As Integer    'serve a sapere se bisogna scippare numero di quanti carichi ci sono da aggiornare (se Ë 0 non serve)

    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox

    '''''RIEMPIMENTI
    Private Sub riempiiva()
        ' Items are appended without clearing, so each further call adds another four entries to
        ' each combo. ComboBox6 and ComboBox8 both get the same four rates from Principale.
        ComboBox6.Items.Add(Principale.IVA1.Text)
        ComboBox6.Items.Add(Principale.IVA2.Text)
        ComboBox6.Items.Add(Principale.IVA3.Text)
        ComboBox6.Items.Add(Principale.IVA4.Text)

        ComboBox8.Items.Add(Principale.IVA1.Text)
        ComboBox8.Items.Add(Principale.IVA2.Text)
        ComboBox8.Items.Add(Principale.IVA3.Text)
        ComboBox8.Items.Add(Principale.IVA4.Text)
    End Sub
    ''' <summary>
    ''' Fills ComboBox5 with the CodEsterno of the Materiale rows, reading as many rows as the
    ''' preceding count returned.
    ''' </summary>
    Private Sub riempicodici()
        ' Any runtime error below jumps to AhiAhi, which closes the connection, shows a message
        ' and writes to the log.
        On Error GoTo AhiAhi
        ComboBox5.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim comando As MySqlCommand
        Dim risultato As MySqlDataReader
        Dim contacodici As Integer

        Dim strCodici As String = "SELECT count(*) FROM Materiale"
        comando = New MySqlCommand(strCodici, objConnection)
        risultato = comando.ExecuteReader
        risultato.Read()
        contacodici = risultato.Item(0)                   '"count(*)"
        risultato.Close()
        ' With zero rows the second query is skipped and ComboBox5 stays empty after the Clear
        ' above.
        If contacodici > 0 Then
            strCodici = "SELECT CodEsterno FROM Materiale"
            Dim comando1 As New MySqlCommand(strCodici, objConnection)
            Dim risultato1 As MySqlDataReader = comando1.ExecuteReader
            Dim t As Integer
            For t = 0 To contacodici - 1 Step 1
                risultato1.Read()
                ComboBox5.Items.Add(risultato1.Item(0))
            Next
            risultato1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Exit Sub
AhiAhi:
' Any error closes the connection, shows a message and appends a line to Error.log in the
' startup folder, giving the date, error number, line and description.
If objConnection.State = ConnectionState.Open Then objConnection.Close()
If Err.Number <> 0 Then
MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & _
Me.Name.ToString() & vbCrLf & vbCrLf & _
"Contattare il Fornitore del Software per segnalare l'errore.")
Dim SW As String = Application.StartupPath & "\Error.log"
IO.File.AppendAllText(SW, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
Else
End If
    End Sub
    ''' <summary>
    ''' Clears ComboBox3 and adds the five fixed type labels, so calling it again does not duplicate
    ''' them.
    ''' </summary>
    Private Sub RiempiComboTipologie()
        ComboBox3.Items.Clear()
        ComboBox3.Items.Add("VISTA")
        ComboBox3.Items.Add("SOLE")
        ComboBox3.Items.Add("LENTE")
        ComboBox3.Items.Add("LAC")
        ComboBox3.Items.Add("SOLUZIONE")
    End Sub
    ''' <summary>
    ''' Loads supplier names into ComboBox2 and their IDs into FornitoriID, with the same
    ''' count-then-read pattern and error handler as riempicodici.
    ''' </summary>
    Private Sub riempiCombo()
        On Error GoTo AhiAhi
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim comando As MySqlCommand
        Dim risultato As MySqlDataReader
        ' Declared without a type, so it is an Object; the comparison and the ReDim below convert
        ' it at run time.
        Dim contafornitori
        Dim strComumpre As String = "SELECT count(*) FROM Fornitori"
        comando = New MySqlCommand(strComumpre, objConnection)
        risultato = comando.ExecuteReader
        risultato.Read()
        contafornitori = risultato.Item(0)                   '"count(*)"
        risultato.Close()

        If contafornitori > 0 Then
            strComumpre = "SELECT ID,NomeMerce FROM Fornitori"
            ComboBox2.Items.Clear()
            ' Sized to the row count, so FornitoriID(m) is the ID of the m-th name added. For
            ' example, two rows give indexes 0 and 1 in both the combo and the array.
            ReDim FornitoriID(contafornitori - 1)
            Dim comando2 As New MySqlCommand(strComumpre, objConnection)
            Dim risultato2 As MySqlDataReader = comando2.ExecuteReader
            Dim m As Integer
            Dim indexInserito As Integer
            For m = 0 To contafornitori - 1 Step 1
                risultato2.Read()
                indexInserito = ComboBox2.Items.Add(risultato2.Item(1).ToString)
                Dim tT As String = indexInserito.ToString
                Dim temp As String
                temp = tT.TrimEnd(" ")
                temp = temp.TrimStart(" ")
                FornitoriID(m) = risultato2.Item(0)
            Next
            risultato2.Close()
        Else
            ' With no suppliers the combo is disabled and shows placeholder text, and FornitoriID
            ' keeps whatever it held before.
            ComboBox2.Enabled = False
            ComboBox2.Text = "Nessun Fornitore"
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Exit Sub
AhiAhi:
If objConnection.State = ConnectionState.Open Then objConnection.Close()
If Err.Number <> 0 Then
MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & _
Me.Name.ToString() & vbCrLf & vbCrLf & _
"Contattare il Fornitore del Software per segnalare l'errore.")
Dim SW As String = Application.StartupPath & "\Error.log"
IO.File.AppendAllText(SW, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
Else
End If
    End Sub
    ''' <summary>
    ''' Has no On Error handler, so a database failure here raises an exception to its caller, for
    ''' example canc.
    ''' </summary>
    Private Sub riempicombomagazzini()
        ComboBox1.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim comando As MySqlCommand
        Dim risultato As MySqlDataReader
        Dim contamagazzini As Integer
        Dim strComumpre As String = "SELECT count(*) FROM Magazzino"
        comando = New MySqlCommand(strComumpre, objConnection)
        risultato = comando.ExecuteReader
        risultato.Read()
        contamagazzini = risultato.Item(0)                   '"count(*)"
        risultato.Close()
        If contamagazzini > 0 Then
            ComboBox1.Enabled = True
            ComboBox1.Text = ""
            strComumpre = "SELECT ID,Nome FROM Magazzino ORDER BY Nome"
            ' Example: rows (ID 5, "Centro") and (ID 2, "Deposito") give items Centro and Deposito
            ' and MAGAZZINO = {5, 2}, so selecting index 1 means warehouse 2.
            ReDim MAGAZZINO(contamagazzini - 1)
            Dim comando2 As New MySqlCommand(strComumpre, objConnection)
            Dim risultato2 As MySqlDataReader = comando2.ExecuteReader
            Dim m As Integer
            For m = 0 To contamagazzini - 1 Step 1
                risultato2.Read()
                ComboBox1.Items.Add(risultato2.Item(1))
                MAGAZZINO(m) = risultato2.Item(0)
            Next
            risultato2.Close()
            ' Selecting the first warehouse makes ComboBox1.Text non-empty, which both
            ' provabottone and Button1_Click require before a load.
            ComboBox1.SelectedIndex = 0
        Else
            ' Without warehouses, loading is blocked: the combo is disabled and the user is
            ' offered InsMagazzino, shown as an MDI child of Principale while this form minimizes;
            ' declining disables TextBox1 instead.
            ComboBox1.Enabled = False
            ComboBox1.Text = "Nessun magazzino"
            MsgBox("Prima di poter caricare la merce" & Chr(13) & "bisogna inserire almeno un magazzino.", vbInformation + vbOKOnly)
            chiudi = 1
            Dim inputimp As MsgBoxResult
            inputimp = MsgBox("Si desidera inserire ora un magazzino?", vbYesNo)
            If inputimp = vbYes Then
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
    ''' Checking selects entry by TextBox1 and shows Button4; unchecking only hides Button4.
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
    ''' Resets the whole form; TextBox4 and TextBox9 get "0,00" and TextBox13 gets "0". Each combo
    ''' reload opens and closes the connection again.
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
        If ComboBox1.Items.Count > 0 Then ComboBox1.SelectedIndex = 0
        ' Unchecking and rechecking forces RadioButton1.CheckedChanged to run even if it was
        ' already checked. That re-enables and focuses TextBox1, disables TextBox2 and shows
        ' Button4.
        RadioButton1.Checked = False
        RadioButton1.Checked = True
        PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
        TextBoxImg.Text = ""
        TextBox33.Text = ""
        TextBox35.Text = ""
        DataGridView2.Rows.Clear()
    End Sub
    ''' <summary>
    ''' Lighter reset: it keeps TextBox1, TextBox14 and the combos, leaves TextBox13 empty rather
    ''' than "0", and does not query the database.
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
    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        If TextBox2.Text <> "" Then
            ' Assigning Text raises TextChanged again, but the second pass finds no leading spaces
            ' and makes no further change.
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
    ''' Unlike disattivasecondostep, this also enables TextBox1 and TextBox2.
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
    ''' An empty quantity counts as "0". Button1 is enabled for a positive quantity with an enabled,
    ''' filled warehouse and a 13-character TextBox1, or for any 12-character TextBox1, or for a
    ''' non-empty TextBox2 with an enabled warehouse. Example: quantity "0" with a 12-character code
    ''' still enables it.
    ''' </summary>
    Private Sub provabottone()
        Dim qta As String = TextBox13.Text
        If TextBox13.Text = "" Then
            qta = "0"
        End If
        If IsNumeric(qta) Then
            If ((Int(qta) > 0 And ComboBox1.Text <> "" And Int(qta) > 0 And ComboBox1.Enabled = True And ComboBox1.Text <> "" And TextBox1.Text.Length = Me.LUNGHEZZA) Or TextBox1.Text.Length = 12 Or (TextBox2.Text <> "" And ComboBox1.Enabled = True)) Then
                Button1.Enabled = True
            Else
                Button1.Enabled = False
            End If
        Else
            Button1.Enabled = False
        End If
    End Sub
    Private Sub TextBox13_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox13.KeyPress
        ' Lets through only digit keys and backspace (character code 8); every other key press is
        ' discarded.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 Then
            e.Handled = True
        End If
    End Sub

    Private Sub SaveImg()
        ' With no picked image nothing is copied and no database update runs.
        If TextBoxImg.Text = "" Then Exit Sub
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' The file is named after TextBox1 and keeps the extension of the picked file. For
        ' example, "C:\foto\a.jpeg" gives PercorsoDati\Item\<code>.jpeg.
        Dim path As String = Principale.PercorsoDati & "\Item\" & TextBox1.Text & IO.Path.GetExtension(TextBoxImg.Text)
        ' Copying is skipped when the picked file already is the destination; otherwise any
        ' existing file with that name is overwritten.
        If TextBoxImg.Text <> path Then
            File.Copy(TextBoxImg.Text, path, True)
        End If

        ' The path is stored on the Merce row whose ID is in TextBox15; Button1_Click runs this
        ' after caricamerce.
        Dim strComumpre = "UPDATE Merce SET Immagine=@Immagine WHERE ID=@ID"
        Dim comando As New MySqlCommand(strComumpre, objConnection)
        comando.Parameters.AddWithValue("@Immagine", path)
        comando.Parameters.AddWithValue("@ID", TextBox15.Text)
        Dim risultato2 As MySqlDataAdapter = comando.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' When DataGridView2 lists rows, one must be chosen, filling TextBox33 or TextBox35,
        ' before loading.
        If TextBox33.Text = "" And DataGridView2.RowCount > 0 And TextBox35.Text = "" Then
            MsgBox("Selezionare L'identificativo dalla tabella!", vbExclamation + vbOKOnly)
            Exit Sub
        End If
        ' ComboBox8 must hold a numeric VAT rate; it can be typed as well as picked from the list.
        If ComboBox8.Text = "" Or IsNumeric(ComboBox8.Text) = False Then
            MsgBox("E' necessario inserire un'aliquota iva di riferimento valida.", vbExclamation)
            Exit Sub
        End If
        ' AndAlso keeps Int from being applied to an empty quantity.
        If TextBox13.Text <> "" AndAlso Int(TextBox13.Text) > 0 Then
            Dim inputimp As MsgBoxResult
            If TextBox12.Text = "" Then
                inputimp = MsgBox("Attenzione. Si consiglia di selezionare una TIPOLOGIA di merce prima di procedere." & Chr(13) & "Procedere ugualmente?", vbYesNo)
            Else
                inputimp = vbYes
            End If
            If inputimp = vbYes Then
                ' Compares the literal text "0,00" set by canc, so a price typed as "0" does not
                ' trigger this question.
                If TextBox4.Text = "0,00" Or TextBox9.Text = "0,00" Then
                    Dim inputimp4 As MsgBoxResult
                    inputimp4 = MsgBox("Prezzo d'acquisto e/o prezzo di vendita pari a €0,00." & Chr(13) & "Caricare ugualmente?", vbYesNo)
                    If inputimp4 = vbYes Then
                        If ComboBox1.Text <> "" Then
                            ' Load steps run in this order: the two code checks, goods insert,
                            ' image save, material, stock movement, invoice row, the optional
                            ' recalculation, then stock level. The form is then reset and TextBox1
                            ' focused.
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
                            MsgBox("Nessun Magazzino di destinazione specificato!", vbExclamation + vbOKOnly)
                        End If
                    End If
                Else
                    ' Same load sequence as the confirmed zero-price branch above; a change to the
                    ' steps has to be made in both places.
                    If ComboBox1.Text <> "" Then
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
                        MsgBox("Nessun Magazzino di destinazione specificato!", vbExclamation + vbOKOnly)
                    End If
                End If
            End If
        Else
            MsgBox("Inserire una quantità da caricare maggiore di 0!", vbExclamation + vbOKOnly)
        End If
    End Sub
End Class
