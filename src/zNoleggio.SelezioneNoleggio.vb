' Fills the detail controls on the right of the rental form from the row selected in
' DataGridView3, and sends edits back through the edit button. SelezionaNoleggio reads that row by
' fixed column index and recomputes the rental price. When the rental is linked to a previous one,
' it scans every grid row to total the whole group and decide whether all of it is paid. It then
' uses the shared objConnection to look up the product image path and the client details, closing
' each data reader before the next command runs. Button6_Click rejects an empty selection or a
' rental set as its own predecessor, and only then calls ModificaNoleggio and Reset.
Imports MySql.Data.MySqlClient
Imports System.IO
Partial Public Class zNoleggio
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Detail controls filled by SelezionaNoleggio; WithEvents lets handlers attach to them through
    ''' Handles clauses.
    ''' </summary>
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents DateTimePicker2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents NumericUpDown5 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown6 As System.Windows.Forms.NumericUpDown
    ''' <summary>
    ''' Price of the selected rental: column 7 times column 22, plus the column 23 amount, rounded
    ''' to two decimals.
    ''' </summary>
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Total for the whole linked group, or the single rental price when there is no link.
    ''' </summary>
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Checked only when no rental in the linked group is marked "NO" in column 21.
    ''' </summary>
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents NumericUpDown7 As System.Windows.Forms.NumericUpDown
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents TextBox27 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton11 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton10 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton9 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton8 As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Together with ComboBox5, marks the previous rental; Button6_Click reads both.
    ''' </summary>
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox

    'Prende informazioni sul noleggio evidenziato e le inserisce nella Griglia di destra
    Private Sub SelezionaNoleggio()
        ' DataGridView3 must have a current row, or every CurrentRow.Index here throws.
        TextBox15.Text = CType(DataGridView3.Item(0, DataGridView3.CurrentRow.Index).Value, String) 'NumRiga
        TextBox17.Text = CType(DataGridView3.Item(2, DataGridView3.CurrentRow.Index).Value, String) 'NrProfila

        ' Only the exact text "SI" checks the box; any other value clears it. The same rule
        ' applies to the paid flag in column 21 below.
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

        ' Example: 10.5 in column 7, 3 in column 22 and 2 in column 23 give 10.5 * 3 + 2 = 33.5.
        TextBox19.Text = Math.Round(((DataGridView3.Item(7, DataGridView3.CurrentRow.Index).Value * DataGridView3.Item(22, DataGridView3.CurrentRow.Index).Value) + DataGridView3.Item(23, DataGridView3.CurrentRow.Index).Value), 2)

        ' Column 1 holds the link to a previous rental; 0 means there is none.
        If DataGridView3.Item(1, DataGridView3.CurrentRow.Index).Value <> 0 Then 'Se esiste abbinato un noleggio precedente
            Dim TotaleAppNoleggiPrecedenti As Double = 0 'Totale dell'Abbonamento
            Dim FlagTuttoPagato As Integer = 1 'Variabile che ci dice se abbiamo pagato l'intero abbonamento

            ' The scan also matches the selected row itself, because its column 1 equals the key.
            ' Example: three rows share key 7, each with multiplier 1 and no extra amount, priced
            ' 20, 20 and 25; the total is 65, and one "NO" among them clears CheckBox7.
            For cicloD As Integer = 0 To DataGridView3.RowCount - 1 'per ogni noleggio del dataGrid
                If DataGridView3.Item(1, cicloD).Value = DataGridView3.Item(1, DataGridView3.CurrentRow.Index).Value Then 'Cerca i noleggi Precedenti
                    TotaleAppNoleggiPrecedenti += (DataGridView3.Item(7, cicloD).Value * DataGridView3.Item(22, cicloD).Value) + DataGridView3.Item(23, cicloD).Value 'Calcolo il TotaleAbbonamento
                    ' Only the exact text "NO" marks a rental unpaid; any other value leaves the
                    ' flag at 1.
                    If DataGridView3.Item(21, cicloD).Value = "NO" Then 'Se c'è anche solo un noleggio attivo non pagato
                        FlagTuttoPagato = 0 'allora non è pagato
                    End If
                End If
            Next ' alla fine del ciclo avrò un flag che mi dice se ho pagato o meno tutto 
            TextBox20.Text = TotaleAppNoleggiPrecedenti 'Inserisco nella TextBox il Prezzo dell'intero Abbonamento

            If FlagTuttoPagato = 1 Then 'Se l'intero abbonamento è pagato 
                CheckBox7.Checked = True
            Else ' Se no
                CheckBox7.Checked = False
            End If

        Else 'Se non esiste abbinato un noleggio Precedente
            ' A rental with no link is its own group, so the group total and paid state equal its
            ' own.
            TextBox20.Text = TextBox19.Text 'Inserisce il prezzo del noleggio
            CheckBox7.Checked = CheckBox6.Checked
        End If

        ' "--/--/----" marks a rental with no date in column 15, so the date and time controls
        ' default to now.
        If DataGridView3.Item(15, DataGridView3.CurrentRow.Index).Value = "--/--/----" Then
            DateTimePicker2.Value = Date.Now.Date
            NumericUpDown6.Value = Date.Now.Hour
            NumericUpDown5.Value = Date.Now.Minute
            ComboBox8.SelectedIndex = ComboBox8.SelectionStart
        Else
            ' The stored text is cut by position: the first ten characters give the date,
            ' characters 13 and 14 the hour, and the last two the minute. Removing ":" keeps a
            ' one-digit hour or minute parseable when a colon falls inside the two characters
            ' taken.
            DateTimePicker2.Value = DataGridView3.Item(15, DataGridView3.CurrentRow.Index).Value.ToString.Substring(0, 10)
            NumericUpDown6.Value = DataGridView3.Item(15, DataGridView3.CurrentRow.Index).Value.ToString.Substring(13, 2).Replace(":", "")
            NumericUpDown5.Value = DataGridView3.Item(15, DataGridView3.CurrentRow.Index).Value.ToString.Substring(DataGridView3.Item(15, DataGridView3.CurrentRow.Index).Value.ToString.Length - 2, 2).Replace(":", "")
            ComboBox8.SelectedItem = DataGridView3.Item(16, DataGridView3.CurrentRow.Index).Value
        End If
        ' Popolo le caselle Immagine e le informazioni sul Prodotto 
        NumericUpDown1.Value = DataGridView3.Item(7, DataGridView3.CurrentRow.Index).Value 'Prezzo
        ' Assigning a NumericUpDown value outside its Minimum and Maximum throws
        ' ArgumentOutOfRangeException. This applies here and to the hour, minute and column 23
        ' assignments.
        NumericUpDown2.Value = DataGridView3.Item(20, DataGridView3.CurrentRow.Index).Value ' Iva 

        ' An unit text not listed here leaves the radio buttons as the previous selection set
        ' them.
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

        ' Only "Altro" carries free text from column 26 into TextBox27; the named cards clear it,
        ' and an unlisted value changes nothing.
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

        TextBox6.Text = DataGridView3.Item(9, DataGridView3.CurrentRow.Index).Value '- Descrizione
        TextBox3.Text = DataGridView3.Item(10, DataGridView3.CurrentRow.Index).Value ' + OVER Desc
        TextBox18.Text = DataGridView3.Item(24, DataGridView3.CurrentRow.Index).Value '- OVER Desc

        NumericUpDown7.Value = DataGridView3.Item(23, DataGridView3.CurrentRow.Index).Value '- IncassoRitardoAbbonamento

        TextBox21.Text = DataGridView3.Item(18, DataGridView3.CurrentRow.Index).Value '- GiacenzaAnticipo
        TextBox16.Text = DataGridView3.Item(17, DataGridView3.CurrentRow.Index).Value '- Preced
        ' Comparing the text with 0 makes Visual Basic convert it to a number. A nonzero value
        ' fills ComboBox5 and checks CheckBox3, the pair that Button6_Click checks against
        ' self-reference.
        If TextBox16.Text <> 0 Then
            ComboBox5.Text = TextBox16.Text
            CheckBox3.Checked = True
        Else
            ComboBox5.Text = ""
            CheckBox3.Checked = False
        End If

        TextBox4.Text = DataGridView3.Item(3, DataGridView3.CurrentRow.Index).Value '- IdProdotto
        TextBox5.Text = DataGridView3.Item(5, DataGridView3.CurrentRow.Index).Value '- Quant
        TextBox7.Text = DataGridView3.Item(14, DataGridView3.CurrentRow.Index).Value '- Disponibilità

        'Immagine e Descrizione Prodotto
        If objConnection.State = ConnectionState.Closed Then objConnection.Open() 'apre la connessione col database

        ' The product ID from column 3 is passed as a parameter, not concatenated into the SQL.
        Dim Query As Object = "SELECT * FROM NoleggioProdottiPerStorico WHERE ID=@ID"
        Dim mySqlQuery As New MySqlCommand(Query, objConnection)
        mySqlQuery.Parameters.AddWithValue("@ID", TextBox4.Text)
        Dim ReadMysqlQuery As MySqlDataReader
        ReadMysqlQuery = mySqlQuery.ExecuteReader
        Dim PathImg As String = ""
        Try
            ' With no matching product row, no path is set and the no-photo image is shown.
            If Not ReadMysqlQuery.Read() Then Exit Try

            Dim IdProdotto As String = CType(ReadMysqlQuery(1), String)
            Dim Prezzo As String = CType(ReadMysqlQuery(2), String)
            Dim Descrizione As String = CType(ReadMysqlQuery(3), String)
            Dim OVER As String = CType(ReadMysqlQuery(4), String)
            Dim DataOVER As String = CType(ReadMysqlQuery(5), String)
            Dim Cod As String = CType(ReadMysqlQuery(6), String)
            ' PathImg is the only value read here that is used after the block.
            PathImg = CType(ReadMysqlQuery(7), String)
            Dim ReparIDProdotto As Integer = CType(ReadMysqlQuery(8), Integer)
        Finally
            ' The reader must be closed before the next ExecuteReader on the same objConnection.
            ' Only one open reader is allowed per MySQL connection.
            ReadMysqlQuery.Close()
        End Try

        ' The old image is captured before replacement so it can be disposed afterwards.
        Dim vecchiaImg As Image = PictureBoxImg.Image
        If File.Exists(PathImg) Then
            ' The image is copied from a stream, so the file is not kept locked.
            Using fs As New FileStream(PathImg, FileMode.Open, FileAccess.Read)
                Using img As Image = Image.FromStream(fs)
                    PictureBoxImg.Image = New Bitmap(img)
                End Using
            End Using
        Else
            ' The placeholder image is shared with ArcImg's picture box, not copied.
            PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
        End If
        ' The old image is disposed only if it is not still displayed and is not the shared
        ' placeholder. Disposing the placeholder would break ArcImg's picture box.
        If vecchiaImg IsNot Nothing AndAlso vecchiaImg IsNot PictureBoxImg.Image AndAlso vecchiaImg IsNot ArcImg.PictureBoxNoFoto.Image Then
            vecchiaImg.Dispose()
        End If

        ' Column 4 holds the client ID used for the Anagrafica lookup.
        TextBox8.Text = DataGridView3.Item(4, DataGridView3.CurrentRow.Index).Value '- Id Cliente
        'Informazioni Cliente
        Query = "SELECT * FROM Anagrafica WHERE ID=@ID"
        Dim mySqlQuery2 As New MySqlCommand(Query, objConnection)
        mySqlQuery2.Parameters.AddWithValue("@ID", TextBox8.Text)
        Dim ReadMysqlQuery2 As MySqlDataReader
        ReadMysqlQuery2 = mySqlQuery2.ExecuteReader
        Try
            ReadMysqlQuery2.Read()

            ' The full name joins columns 1, 2 and 3 with single spaces.
            TextBox2.Text = ReadMysqlQuery2(1) & " " & ReadMysqlQuery2(2) & " " & ReadMysqlQuery2(3)
            TextBox1.Text = CType(ReadMysqlQuery2(4), String)
            TextBox11.Text = CType(ReadMysqlQuery2(17), String)
        Finally
            ' Closing here leaves objConnection free for the next command, as after the product
            ' query.
            ReadMysqlQuery2.Close()
        End Try
    End Sub

    ' Bottone per Modificare Noleggio con invio import nel database
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' TextBox15 is empty until SelezionaNoleggio has loaded a row, so this blocks edits with
        ' nothing selected.
        If TextBox15.Text = "" Then
            MsgBox("Nessun Noleggio Selezionato!", vbCritical)
        ElseIf CheckBox3.Checked And (ComboBox5.Text = TextBox15.Text) Then
            MsgBox("Attenzione! Non si può impostare un Noleggio come precedente di se stesso!", vbCritical)
        Else
            ' Reset runs only after ModificaNoleggio has returned.
            ModificaNoleggio()
            Reset()
        End If
    End Sub

End Class
