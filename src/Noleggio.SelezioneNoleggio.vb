' Fills the rental form from the current row of DataGridView3, then loads the product photo and
' the customer details through the shared objConnection. Every grid cell is read by a fixed column
' index, so the grid's column order must match these indexes. The photo is copied into a Bitmap
' held in fotoNoleggioCaricata, so the file can be closed while the image stays on screen. The
' image shown before is disposed only after the PictureBox has been given the new one. The Button6
' handler checks the selection before saving through ModificaNoleggio and clearing with Reset.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class Noleggio
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Image this form owns and shows in PictureBoxImg; each selection replaces it and disposes the
    ''' old one.
    ''' </summary>
    Private fotoNoleggioCaricata As Image

    ''' <summary>
    ''' Needs a current row in DataGridView3; every value below is taken from CurrentRow.Index.
    ''' </summary>
    Private Sub SelezionaNoleggio()
        TextBox15.Text = DataGridView3.Item(0, DataGridView3.CurrentRow.Index).Value
        TextBox17.Text = DataGridView3.Item(2, DataGridView3.CurrentRow.Index).Value

        ' Only the exact text "SI" ticks the box; any other value clears it.
        If DataGridView3.Item(8, DataGridView3.CurrentRow.Index).Value = "SI" Then
            CheckBox5.Checked = True
        Else
            CheckBox5.Checked = False
        End If

        If DataGridView3.Item(21, DataGridView3.CurrentRow.Index).Value = "SI" Then
            CheckBox6.Checked = True
        Else
            CheckBox6.Checked = False
        End If

        'SE IL NOLEGGIO PUO ESSERE CHIUSO
        TextBox19.Text = Math.Round(DataGridView3.Item(7, DataGridView3.CurrentRow.Index).Value * DataGridView3.Item(22, DataGridView3.CurrentRow.Index).Value + DataGridView3.Item(23, DataGridView3.CurrentRow.Index).Value, 2)
        ' When column 1 is nonzero it groups rows. TextBox20 sums column 7 times column 22 plus
        ' column 23 over every row in the group, including this one. For example, rows of 2*5+1
        ' and 3*4+0 give 23. CheckBox7 stays ticked only if no row in the group has "NO" in column
        ' 21.
        If DataGridView3.Item(1, DataGridView3.CurrentRow.Index).Value <> CInt(0) Then
            Dim total As Double = 0
            Dim pagamento As Integer = 1
            For i As Integer = 0 To DataGridView3.RowCount - 1
                If DataGridView3.Item(1, i).Value = DataGridView3.Item(1, DataGridView3.CurrentRow.Index).Value Then
                    total += DataGridView3.Item(7, i).Value * DataGridView3.Item(22, i).Value + DataGridView3.Item(23, i).Value
                    If DataGridView3.Item(21, i).Value = "NO" Then
                        pagamento = 0
                    End If
                End If
            Next
            TextBox20.Text = total
            If pagamento = 1 Then
                CheckBox7.Checked = True
            Else
                CheckBox7.Checked = False
            End If
        Else
            ' With no group, the total and paid flag are this row's own values.
            TextBox20.Text = TextBox19.Text
            CheckBox7.Checked = CheckBox6.Checked
        End If
        'SE IL NOLEGGIO PUO ESSERE CHIUSO

        If DataGridView3.Item(15, DataGridView3.CurrentRow.Index).Value = "--/--/----" Then
            ' The placeholder "--/--/----" means no end time yet, so the pickers default to the
            ' current date, hour and minute.
            DateTimePicker2.Value = Date.Now.Date
            NumericUpDown6.Value = Date.Now.Hour
            NumericUpDown5.Value = Date.Now.Minute
            ComboBox8.SelectedIndex = ComboBox8.SelectionStart
        Else
            ' The stored text is split by position: the first ten characters are the date,
            ' characters 13 and 14 are the hour, and the last two are the minute. A colon picked
            ' up by a one-digit hour or minute is removed.
            DateTimePicker2.Value = DataGridView3.Item(15, DataGridView3.CurrentRow.Index).Value.ToString.Substring(0, 10)
            NumericUpDown6.Value = DataGridView3.Item(15, DataGridView3.CurrentRow.Index).Value.ToString.Substring(13, 2).Replace(":", "")
            NumericUpDown5.Value = DataGridView3.Item(15, DataGridView3.CurrentRow.Index).Value.ToString.Substring(DataGridView3.Item(15, DataGridView3.CurrentRow.Index).Value.ToString.Length - 2, 2).Replace(":", "")
            ComboBox8.SelectedItem = DataGridView3.Item(16, DataGridView3.CurrentRow.Index).Value
        End If
        'SELEZIONA CUSTOM DATE FINE PRESTITO

        NumericUpDown1.Value = DataGridView3.Item(7, DataGridView3.CurrentRow.Index).Value
        NumericUpDown2.Value = DataGridView3.Item(20, DataGridView3.CurrentRow.Index).Value
        ' Column 19 picks the time-unit radio button; a value not listed leaves all five
        ' unchanged.
        Select Case DataGridView3.Item(19, DataGridView3.CurrentRow.Index).Value
            Case "Minuto"
                RadioButton5.Checked = True
            Case "Ora"
                RadioButton1.Checked = True
            Case "Giorno"
                RadioButton2.Checked = True
            Case "Mese"
                RadioButton3.Checked = True
            Case "Anno"
                RadioButton4.Checked = True
        End Select
        ' Only "Altro" carries a custom card name, taken from column 26; the named cards clear
        ' TextBox27.
        Select Case DataGridView3.Item(25, DataGridView3.CurrentRow.Index).Value
            Case "Visa"
                RadioButton8.Checked = True
                TextBox27.Text = ""
            Case "Maestro"
                RadioButton9.Checked = True
                TextBox27.Text = ""
            Case "MasterCard"
                RadioButton10.Checked = True
                TextBox27.Text = ""
            Case "Altro"
                RadioButton11.Checked = True
                TextBox27.Text = DataGridView3.Item(26, DataGridView3.CurrentRow.Index).Value
        End Select
        TextBox6.Text = DataGridView3.Item(9, DataGridView3.CurrentRow.Index).Value
        TextBox3.Text = DataGridView3.Item(10, DataGridView3.CurrentRow.Index).Value
        TextBox18.Text = DataGridView3.Item(24, DataGridView3.CurrentRow.Index).Value

        NumericUpDown7.Value = DataGridView3.Item(23, DataGridView3.CurrentRow.Index).Value


        TextBox21.Text = DataGridView3.Item(18, DataGridView3.CurrentRow.Index).Value
        TextBox16.Text = DataGridView3.Item(17, DataGridView3.CurrentRow.Index).Value
        ' Column 17 holds the linked previous rental, with 0 meaning none, which clears the link
        ' fields.
        If TextBox16.Text <> 0 Then
            ComboBox5.Text = TextBox16.Text
            CheckBox3.Checked = True
        Else
            ComboBox5.Text = ""
            CheckBox3.Checked = False
        End If
        TextBox4.Text = DataGridView3.Item(3, DataGridView3.CurrentRow.Index).Value
        TextBox5.Text = DataGridView3.Item(5, DataGridView3.CurrentRow.Index).Value
        TextBox7.Text = DataGridView3.Item(14, DataGridView3.CurrentRow.Index).Value

        ' The shared connection is opened only if it is closed and is left open for later queries.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim strSql As Object = "SELECT * FROM NoleggioProdottiPerStorico WHERE ID=?"
        Dim objCommand As New OleDbCommand(strSql, objConnection)
        ' The product ID from column 3 must be numeric, or CInt throws.
        objCommand.Parameters.AddWithValue("?", CInt(TextBox4.Text))
        Dim reader As OleDbDataReader = objCommand.ExecuteReader
        Dim foto As String = ""
        Try
            ' With no product row, foto stays empty, File.Exists fails and the placeholder image
            ' is shown.
            If Not reader.Read() Then Exit Try
            Dim nome As String = reader.Item(1)
            Dim console As String = reader.Item(2)
            Dim tipo As String = reader.Item(3)
            Dim piattaforma As String = reader.Item(4)
            Dim capacita As String = reader.Item(5)
            Dim codice As String = reader.Item(6)
            foto = reader.Item(7)
            Dim idProdotto As Integer = CInt(reader.Item(8))
        Finally
            reader.Close()
        End Try
        ' The old image is kept until PictureBoxImg points elsewhere, so the control never holds a
        ' disposed image.
        Dim precedente As Image = fotoNoleggioCaricata
        fotoNoleggioCaricata = Nothing
        If File.Exists(foto) Then
            Using fs As New FileStream(foto, FileMode.Open, FileAccess.Read)
                Using img As Image = Image.FromStream(fs)
                    ' The copy owns its pixels, so both streams can close without breaking the
                    ' displayed image.
                    fotoNoleggioCaricata = New Bitmap(img)
                End Using
            End Using
            PictureBoxImg.Image = fotoNoleggioCaricata
        Else
            ' fotoNoleggioCaricata stays Nothing here, so the shared placeholder image is never
            ' disposed by the next selection.
            PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
        End If
        If precedente IsNot Nothing Then precedente.Dispose()

        TextBox8.Text = DataGridView3.Item(4, DataGridView3.CurrentRow.Index).Value
        'INZIO RICAVA DATI CLIENTE DA DATABASE
        strSql = "SELECT * FROM Anagrafica WHERE ID=?"
        Dim objCommand2 As New OleDbCommand(strSql, objConnection)
        ' Column 4 holds the customer ID and must be numeric for CInt.
        objCommand2.Parameters.AddWithValue("?", CInt(TextBox8.Text))
        Dim reader2 As OleDbDataReader = objCommand2.ExecuteReader
        Try
            ' The result of Read is not checked, so the customer row must exist before its columns
            ' are read.
            reader2.Read()
            ' The full name joins columns 1 to 3 with single spaces.
            TextBox2.Text = reader2.Item(1) & " " & reader2.Item(2) & " " & reader2.Item(3)
            TextBox1.Text = reader2.Item(4)
            TextBox11.Text = reader2.Item(17)
        Finally
            reader2.Close()
        End Try
        'FINE RICAVA DATI CLIENTE DA DATABASE
    End Sub

    ''' <summary>
    ''' The rental is saved only when one is selected in TextBox15 and it is not set as its own
    ''' previous rental. After ModificaNoleggio runs, Reset clears the form.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click

        If TextBox15.Text = "" Then
            MsgBox("Nessun Noleggio Selezionato!", MsgBoxStyle.Critical)
        ElseIf CheckBox3.Checked And ComboBox5.Text = TextBox15.Text Then
            MsgBox("Attenzione! Non si può impostare un Noleggio come precedente di se stesso!", MsgBoxStyle.Critical)
        Else
            ModificaNoleggio()
            Reset()

        End If
    End Sub


End Class
