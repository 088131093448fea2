' Loads the contract selected in DataGridView1 into the detail controls from an OLE DB database,
' then lets the user open its attachments, jump to the linked invoice or quote, and preview a
' printout. EspandiContratto reads the contract row, its typology, customer, letterhead, linked
' invoice and quote, and attachment list, in that order. Each step uses its own command on the
' shared objConnection, and each reader is closed before the next command runs. The attachment
' grid it fills feeds DataGridView6_CellClick and Button14. The link boxes it fills decide whether
' Button8 and Button7 do anything.
Imports System.IO

Partial Public Class Contratti
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set from column 10 of the ContrattiCliente row, the same text shown in TextBox15. It is only
    ''' assigned when that row exists, so otherwise it keeps the previous contract's value.
    ''' </summary>
    Dim CFCli As String
    ''' <summary>
    ''' Set from column 9 of the ContrattiCliente row, the same text shown in TextBox25, and
    ''' likewise only when that row exists.
    ''' </summary>
    Dim PIVACli As String

    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox29 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox28 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox37 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox36 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox38 As System.Windows.Forms.TextBox
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton

    Private Sub EspandiContratto()
        ' The contract ID comes from the first column of the grid's current row, so a row must be
        ' selected or CurrentRow is Nothing.
        Dim Id As Integer = DataGridView1(0, DataGridView1.CurrentRow.Index).Value
        TextBox33.Text = Id
        Dim Stato As Integer
        Dim ImportoXRata As Double
        ' The shared connection is opened only if it is closed, and it is closed again at the end
        ' of this method.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim queryContratto = "SELECT * FROM Contratti WHERE ID=" & Id
        Dim cmd1 As New OleDb.OleDbCommand(queryContratto, objConnection)
        Dim reader3 As OleDb.OleDbDataReader = cmd1.ExecuteReader
        Dim CheckDataUltimaFatturazione As Integer
        Dim DataUltimaFatturazione As Date
        Dim CheckDoppiaSogliaIVA As Integer
        Dim DataEmissione As Date
        Dim TipoPagamentoSpecifica As Integer
        Dim TipoPagamentoSplit As String
        Dim IDPro As Integer
        Dim IDFatture As Integer
        Dim IDPreventivi As Integer
        Dim nump As String
        Dim numf As String
        Dim TipoImporto As String
        Dim Specificaimporto As String

        ' Read is assumed to find the row, and columns are taken by ordinal, so the column order
        ' of Contratti must match these indexes.
        reader3.Read()
        IDPro = reader3(1)
        Stato = reader3(2)
        IDPreventivi = reader3(3)
        DataEmissione = reader3(4)
        CheckDoppiaSogliaIVA = reader3(5)
        DataUltimaFatturazione = reader3(6)
        CheckDataUltimaFatturazione = reader3(7)
        TipoPagamentoSpecifica = reader3(8)
        ImportoXRata = reader3(9)
        TipoImporto = reader3(10)
        IDFatture = reader3(11)
        ' This overwrites the value read from column 3, so column 12 is the one used for the quote
        ' lookup below.
        IDPreventivi = reader3(12)
        nump = reader3(13)
        numf = reader3(14)
        TipoPagamentoSplit = reader3(15)
        Specificaimporto = reader3(16)
        reader3.Close()

        'PRENDO I DATI DELLE GROSSE OK
        queryContratto = "SELECT * FROM  ContrattiTipologia WHERE ID=" & IDPro
        Dim cmd2 As New OleDb.OleDbCommand(queryContratto, objConnection)
        Dim reader4 As OleDb.OleDbDataReader = cmd2.ExecuteReader
        reader4.Read()
        TextBox32.Text = reader4(1)
        reader4.Close()
        ' The two combos are parallel lists: ComboBox3 gets the position at which IDPro sits in
        ' ComboBox4. For example, with ComboBox4 items 5, 7, 9 and IDPro = 7, index 1 is selected.
        ' If IDPro is not found, IndexOf gives -1 and the selection is cleared.
        ComboBox3.SelectedIndex = ComboBox4.Items.IndexOf(IDPro)
        TextBox34.Text = nump
        TextBox35.Text = ImportoXRata
        DateTimePicker3.Value = DataEmissione
        ' The flags are stored as integers, and only the value 1 checks the box.
        If CheckDoppiaSogliaIVA = 1 Then CheckBox9.Checked = True Else CheckBox9.Checked = False
        DateTimePicker2.Value = DataUltimaFatturazione
        If CheckDataUltimaFatturazione = 1 Then CheckBox1.Checked = True Else CheckBox1.Checked = False
        If TipoPagamentoSpecifica = 1 Then CheckBox3.Checked = True Else CheckBox3.Checked = False

        ' A value matching no case leaves the radio buttons as they were.
        Select Case TipoImporto
            Case "Totale"
                RadioButton1.Checked = True
            Case "Orario"
                RadioButton2.Checked = True
            Case "Giornaliero"
                RadioButton3.Checked = True
        End Select
        TextBox39.Text = Specificaimporto
        Select Case TipoPagamentoSplit
            Case "Bonifico Bancario"
                RadioButton6.Checked = True
            Case "Bollettino Postale"
                RadioButton7.Checked = True
            Case "Altro"
                RadioButton8.Checked = True
        End Select
        ' A Stato of 0 means no state: the box is unchecked and the combos are blanked. Any other
        ' value is located in ComboBox2, using the same parallel-list lookup as ComboBox3.
        If Stato = 0 Then CheckBox8.Checked = False Else CheckBox8.Checked = True
        If Stato <> 0 Then
            ComboBox1.SelectedIndex = ComboBox2.Items.IndexOf(Stato)
        Else
            ComboBox1.Text = ""
            ComboBox2.Text = "0"
        End If
        ' The customer boxes are cleared first, so a contract with no ContrattiCliente row shows
        ' blanks instead of the previous contract's data.
        TextBox20.Text = ""
        TextBox19.Text = ""
        TextBox21.Text = ""
        TextBox24.Text = ""
        TextBox23.Text = ""
        TextBox17.Text = ""
        TextBox16.Text = ""
        TextBox18.Text = ""
        TextBox25.Text = ""
        TextBox15.Text = ""
        TextBox22.Text = ""
        ' The customer and letterhead rows are looked up by the contract's ID.
        queryContratto = "SELECT * FROM ContrattiCliente WHERE IDContratto=" & Id
        Dim cmd4 As New OleDb.OleDbCommand(queryContratto, objConnection)
        Dim reader7 As OleDb.OleDbDataReader = cmd4.ExecuteReader
        If reader7.Read() Then
        TextBox20.Text = reader7(2).ToString()
        TextBox19.Text = reader7(3).ToString()
        TextBox21.Text = reader7(4).ToString()
        TextBox24.Text = reader7(5).ToString()
        TextBox23.Text = reader7(6).ToString()
        TextBox17.Text = reader7(7).ToString()
        TextBox16.Text = reader7(8).ToString()
        ' Columns are not mapped in order: column 11 goes to TextBox18, while columns 9 and 10
        ' also feed PIVACli and CFCli.
        TextBox18.Text = reader7(11).ToString()
        TextBox25.Text = reader7(9).ToString()
        TextBox15.Text = reader7(10).ToString()
        CFCli = reader7(10).ToString()
        PIVACli = reader7(9).ToString()
        TextBox22.Text = reader7(12).ToString()
        End If

        reader7.Close()
        ' The letterhead boxes are not cleared beforehand, so without a ContrattiIntestazione row
        ' they keep the previous values.
        queryContratto = "SELECT * FROM ContrattiIntestazione WHERE IDContratto=" & Id
        Dim cmd6 As New OleDb.OleDbCommand(queryContratto, objConnection)
        Dim reader9 As OleDb.OleDbDataReader = cmd6.ExecuteReader
        If reader9.Read() Then
        TextBox6.Text = reader9(2).ToString()
        TextBox7.Text = reader9(3).ToString()
        TextBox8.Text = reader9(4).ToString()
        TextBox10.Text = reader9(5).ToString()
        TextBox12.Text = reader9(6).ToString()
        TextBox13.Text = reader9(7).ToString()
        TextBox14.Text = reader9(8).ToString()
        TextBox11.Text = reader9(9).ToString()
        TextBox9.Text = reader9(10).ToString()
        ' Column 11 holds a logo path. The image is loaded only if the path is non-empty and the
        ' file exists.
        If reader9(11) <> "" Then
            If System.IO.File.Exists(reader9(11)) Then
                TextBox38.Text = reader9(11)
                ' Image.FromFile keeps the file open until the image is disposed, so the old logo
                ' is released before it is replaced.
                If PictureBox1.Image IsNot Nothing Then PictureBox1.Image.Dispose()
                PictureBox1.Image = Image.FromFile(reader9(11))
                Logo = reader9(11)
            End If
        End If
        End If

        reader9.Close()

        ' These boxes are cleared so that an unlinked invoice or quote shows empty. Button8 and
        ' Button7 stop when their ID box is empty.
        TextBox31.Text = ""
        TextBox29.Text = ""
        TextBox30.Text = ""
        TextBox28.Text = ""
        If (IDFatture <> 0 And IDFatture.ToString <> "") Then
            queryContratto = "SELECT * FROM Fatture WHERE ID=" & IDFatture
            Dim cmdFk As New OleDb.OleDbCommand(queryContratto, objConnection)
            Dim readerFk As OleDb.OleDbDataReader = cmdFk.ExecuteReader
            readerFk.Read()
            TextBox31.Text = readerFk(0).ToString
            ' The display text is the ID followed by columns 2, 3 and 4, e.g. "12 - a/b/c".
            TextBox29.Text = TextBox31.Text & " - " & readerFk(2).ToString & "/" & readerFk(3).ToString & "/" & readerFk(4).ToString
            readerFk.Close()
        End If
        If (IDPreventivi <> 0 And IDPreventivi.ToString <> "") Then
            queryContratto = "SELECT * FROM Preventivi WHERE ID=" & IDPreventivi
            Dim cmdFk As New OleDb.OleDbCommand(queryContratto, objConnection)
            Dim readerFk As OleDb.OleDbDataReader = cmdFk.ExecuteReader
            readerFk.Read()
            TextBox30.Text = readerFk(0).ToString
            TextBox28.Text = TextBox30.Text & " - " & readerFk(2).ToString & "/" & readerFk(3).ToString & "/" & readerFk(4).ToString
            readerFk.Close()
        End If

        DataGridView6.Rows.Clear()
        ' Rows are counted first, then exactly that many rows are read into the grid.
        queryContratto = "SELECT count(*) FROM ContrattiAllegati WHERE IDcontratto=" & Id
        Dim cmd As New OleDb.OleDbCommand(queryContratto, objConnection)
        Dim readercount As OleDb.OleDbDataReader = cmd.ExecuteReader
        readercount.Read()
        Dim NumeroColonne As Integer = readercount(0)
        readercount.Close()
        If NumeroColonne > 0 Then
            queryContratto = "SELECT * FROM ContrattiAllegati WHERE IDcontratto=" & Id
            Dim cmd1Fk As New OleDb.OleDbCommand(queryContratto, objConnection)
            Dim readerFk As OleDb.OleDbDataReader = cmd1Fk.ExecuteReader
            For i As Integer = 0 To NumeroColonne - 1
                readerFk.Read()
                ' The grid was cleared above, so the row added here lands at index i.
                DataGridView6.Rows.Add(1)
                ' Grid column 1 gets the attachment column that Button14 matches against, and grid
                ' column 3 gets the value it opens.
                DataGridView6.Item(0, i).Value = readerFk(0)
                DataGridView6.Item(1, i).Value = readerFk(2)
                DataGridView6.Item(2, i).Value = readerFk(3)
                DataGridView6.Item(3, i).Value = readerFk(4)
            Next
            readerFk.Close()
        End If


        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub
    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged

    End Sub
    Private Sub DataGridView6_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView6.CellClick
        ' The clicked row's name and description columns are copied to the boxes that Button14
        ' reads.
        TextBox37.Text = DataGridView6(1, DataGridView6.CurrentRow.Index).Value
        TextBox36.Text = DataGridView6(2, DataGridView6.CurrentRow.Index).Value
    End Sub
    Private Sub DataGridView6_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView6.CellContentClick

    End Sub
    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        ' Only the first row whose column 1 equals TextBox37 is opened. Shell execution with the
        ' "open" verb hands the value to the system's default handler.
        For i As Integer = 0 To DataGridView6.RowCount - 1
            If TextBox37.Text = DataGridView6(1, i).Value Then
                System.Diagnostics.Process.Start(New ProcessStartInfo(DataGridView6(3, i).Value.ToString) With {.UseShellExecute = True, .Verb = "open"})
                Exit Sub
            End If
        Next
    End Sub
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        ' An empty TextBox31 means the contract has no linked invoice, so nothing happens. CInt
        ' below throws if the box holds non-numeric text.
        If TextBox31.Text = "" Then
            Exit Sub
        Else
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            Dim Proxy As Integer
            Dim Cliente As Integer
            Dim tipocliente As Integer
            Dim tipodocumento As String

            Dim queryContratto = "SELECT * FROM Fatture WHERE ID=?"
            Dim cmd1 As New OleDb.OleDbCommand(queryContratto, objConnection)
            cmd1.Parameters.AddWithValue("@ID", CInt(TextBox31.Text))
            Dim reader3 As OleDb.OleDbDataReader = cmd1.ExecuteReader

            reader3.Read()

            ' These columns of the Fatture row are copied into the invoice form's combos after it
            ' opens.
            Proxy = reader3(4)
            Cliente = reader3(3)
            tipocliente = reader3(1)
            tipodocumento = reader3(10)

            reader3.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            ' Closing the default form instance first means the next reference creates a new one.
            ' It then opens as an MDI child of Principale before its combos are set.
            VisualFattura.Close()
            VisualFattura.MdiParent = Principale
            VisualFattura.Show()
            VisualFattura.ComboBox2.Text = Proxy.ToString
            VisualFattura.ComboBox11.Text = tipodocumento.ToString
            ' The same value goes into both ComboBox2 and ComboBox1 of the invoice form.
            VisualFattura.ComboBox1.Text = Proxy.ToString
            VisualFattura.ComboBox9.Text = Cliente.ToString
            VisualFattura.ComboBox7.Text = tipocliente.ToString
        End If
    End Sub
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' This works like Button8 but for the linked quote, using TextBox30 and the
        ' VisualPreventivo form.
        If TextBox30.Text = "" Then
            Exit Sub
        Else
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            Dim Proxy As Integer
            Dim Cliente As Integer
            Dim tipocliente As Integer

            Dim queryContratto = "SELECT * FROM Preventivi WHERE ID=?"
            Dim cmd1 As New OleDb.OleDbCommand(queryContratto, objConnection)
            cmd1.Parameters.AddWithValue("@ID", CInt(TextBox30.Text))
            Dim reader3 As OleDb.OleDbDataReader = cmd1.ExecuteReader

            reader3.Read()

            Proxy = reader3(4)
            Cliente = reader3(3)
            tipocliente = reader3(1)

            reader3.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            VisualPreventivo.Close()
            VisualPreventivo.MdiParent = Principale
            VisualPreventivo.Show()
            VisualPreventivo.ComboBox1.Text = Proxy.ToString
            VisualPreventivo.ComboBox9.Text = Cliente.ToString
            VisualPreventivo.ComboBox7.Text = tipocliente.ToString
        End If
    End Sub
    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click

        ' A new preview dialog is built on every click, after the old one is disposed. It uses the
        ' printer named in Principale.TextBox8 when that box is non-empty, and the default printer
        ' otherwise.
        If PrintPreviewDialog1 IsNot Nothing Then PrintPreviewDialog1.Dispose()
        PrintPreviewDialog1 = New PrintPreviewDialog()
        PrintPreviewDialog1.Document = PrintDocument1
        If Principale.TextBox8.Text <> "" Then
            PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
        End If
        PrintPreviewDialog1.ShowDialog()

    End Sub

End Class
