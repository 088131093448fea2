' Loads the contract selected in DataGridView1 from MySQL and shows it across the form's controls.
' EspandiContratto reads the main Contratti row first, because its type, linked contract, invoice
' and quote IDs drive the later queries for type name, client, letterhead, invoice, quote and
' attachments. Every query goes through the shared objConnection, which is opened on demand and
' closed when each method ends. The attachment grid it fills is then used by the grid click
' handler and Button14 to open a file. Button8 and Button7 reopen the linked invoice or quote in
' another MDI child, using the ID EspandiContratto left in TextBox31 or TextBox30.
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class zContratti
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' CFCli and PIVACli are set only when a ContrattiCliente row is found, so otherwise they keep
    ''' the previous contract's values.
    ''' </summary>
    Dim CFCli As String
    Dim PIVACli As String

    ''' <summary>
    ''' TextBox37 holds the column 1 value of the clicked attachment row, and Button14 matches grid
    ''' rows against it.
    ''' </summary>
    Friend WithEvents TextBox37 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox36 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox28 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox38 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Shows the letterhead logo loaded from the path in TextBox38.
    ''' </summary>
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Button15 gives PrintDocument1 to a new preview dialog each time.
    ''' </summary>
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog

    ''' <summary>
    ''' Needs a current row in DataGridView1 whose column 0 holds the contract ID. Each reader is
    ''' closed before the next command runs, because one MySqlConnection serves only one open reader
    ''' at a time.
    ''' </summary>
    Private Sub EspandiContratto()

        Dim Numero As Integer
        Dim IDContratto As Integer
        Dim IDTipologia As Integer
        Dim Scadenza As Date
        Dim Rinnovo As Integer
        Dim Inizio As Date
        Dim Automatico As Integer
        Dim IDFattura As Integer
        Dim IDPreventivo As Integer
        Dim Prezzo As Double
        Dim Durata As String
        Dim Condizione As String
        Dim Fatturazione As String
        Dim Periodo As String
        Dim Pagamento As String
        Dim ID As Integer


        ' With no current row, CurrentRow is Nothing and this line throws before any query runs.
        Numero = DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value
        TextBox33.Text = Numero
        If (objConnection.State = ConnectionState.Closed) Then objConnection.Open()

        Dim strSQL As String
        strSQL = "SELECT * FROM Contratti WHERE ID=" & Numero
        Dim objCommand As New MySqlCommand(strSQL, objConnection)
        Dim objDataReader As MySqlDataReader
        objDataReader = objCommand.ExecuteReader()
        ' Only these column reads are guarded. If the ID matches no row, Read returns False and
        ' Item throws. The catch then closes the reader and connection before rethrowing, so the
        ' next call starts with a closed connection.
        Try
        objDataReader.Read()
        IDTipologia = objDataReader.Item(1)
        IDContratto = objDataReader.Item(2)
        IDPreventivo = objDataReader.Item(3)
        Scadenza = objDataReader.Item(4)
        Rinnovo = objDataReader.Item(5)
        Inizio = objDataReader.Item(6)
        Automatico = objDataReader.Item(7)
        ID = objDataReader.Item(8)
        Prezzo = objDataReader.Item(9)
        Durata = objDataReader.Item(10)
        IDFattura = objDataReader.Item(11)
        ' Column 12 overwrites the value read from column 3, so column 12 is the quote ID used
        ' further down.
        IDPreventivo = objDataReader.Item(12)
        Fatturazione = objDataReader.Item(13)
        Periodo = objDataReader.Item(14)
        Pagamento = objDataReader.Item(15)
        Condizione = objDataReader.Item(16)
        Catch
            objDataReader.Close()
            objConnection.Close()
            Throw
        End Try
        objDataReader.Close()

        strSQL = "SELECT * FROM  ContrattiTipologia WHERE ID=" & IDTipologia
        Dim objCommand2 As New MySqlCommand(strSQL, objConnection)
        Dim objDataReader2 As MySqlDataReader
        objDataReader2 = objCommand2.ExecuteReader()
        ' The Read result is not checked, so a missing type row makes Item(1) throw with the
        ' connection still open.
        objDataReader2.Read()
        TextBox32.Text = objDataReader2.Item(1)
        objDataReader2.Close()

        ' The ID's position in ComboBox4 is used as the index in ComboBox3, so both lists must
        ' hold their items in the same order. If the ID is not found, IndexOf gives -1 and
        ' ComboBox3 has no selection.
        ComboBox3.SelectedIndex = ComboBox4.Items.IndexOf(IDTipologia)
        TextBox34.Text = Fatturazione
        TextBox35.Text = Prezzo
        DateTimePicker3.Value = Scadenza
        ' Flags are stored as integers: 1 checks the box and any other value clears it.
        If Rinnovo = 1 Then
            CheckBox9.Checked = True
        Else
            CheckBox9.Checked = False
        End If
        DateTimePicker2.Value = Inizio
        If Automatico = 1 Then
            CheckBox1.Checked = True
        Else
            CheckBox1.Checked = False
        End If
        If ID = 1 Then
            CheckBox3.Checked = True
        Else
            CheckBox3.Checked = False
        End If
        ' A value outside these three leaves the radio buttons as they were, showing the previous
        ' contract's choice. The same holds for Pagamento below.
        Select Case Durata
            Case "Totale"
                RadioButton1.Checked = True
            Case "Orario"
                RadioButton2.Checked = True
            Case "Giornaliero"
                RadioButton3.Checked = True
        End Select
        TextBox39.Text = Condizione

        Select Case Pagamento
            Case "Bonifico Bancario"
                RadioButton6.Checked = True
            Case "Bollettino Postale"
                RadioButton7.Checked = True
            Case "Altro"
                RadioButton8.Checked = True
        End Select
        ' A linked-contract ID of 0 means no linked contract: the box is cleared and the combos
        ' are set to blank and "0".
        If IDContratto = 0 Then
            CheckBox8.Checked = False
        Else
            CheckBox8.Checked = True
        End If
        If IDContratto <> 0 Then
            ComboBox1.SelectedIndex = ComboBox2.Items.IndexOf(IDContratto)
        Else
            ComboBox1.Text = ""
            ComboBox2.Text = "0"
        End If

        ' These boxes are cleared first so that a contract without a client row shows empty fields
        ' instead of the last contract's data.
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

        ' The client and letterhead rows are keyed by the contract number.
        strSQL = "SELECT * FROM ContrattiCliente WHERE IDContratto=" & Numero
        Dim objCommand4 As New MySqlCommand(strSQL, objConnection)
        Dim objDataReader4 As MySqlDataReader
        objDataReader4 = objCommand4.ExecuteReader()
        If objDataReader4.Read() Then
        TextBox20.Text = objDataReader4.Item(2).ToString
        TextBox19.Text = objDataReader4.Item(3).ToString
        TextBox21.Text = objDataReader4.Item(4).ToString
        TextBox24.Text = objDataReader4.Item(5).ToString
        TextBox23.Text = objDataReader4.Item(6).ToString
        TextBox17.Text = objDataReader4.Item(7).ToString
        TextBox16.Text = objDataReader4.Item(8).ToString

        ' Column 9 goes to TextBox25 and PIVACli, and column 10 goes to TextBox15 and CFCli.
        TextBox18.Text = objDataReader4.Item(11).ToString
        TextBox25.Text = objDataReader4.Item(9).ToString
        TextBox15.Text = objDataReader4.Item(10).ToString
        CFCli = objDataReader4.Item(10).ToString
        PIVACli = objDataReader4.Item(9).ToString

        TextBox22.Text = objDataReader4.Item(12).ToString
        End If
        objDataReader4.Close()

        strSQL = "SELECT * FROM ContrattiIntestazione WHERE IDContratto=" & Numero
        Dim objCommand3 As New MySqlCommand(strSQL, objConnection)
        Dim objDataReader3 As MySqlDataReader
        objDataReader3 = objCommand3.ExecuteReader()
        ' When no letterhead row exists, these boxes, TextBox38 and the logo keep what they showed
        ' before.
        If objDataReader3.Read() Then
        TextBox6.Text = objDataReader3.Item(2).ToString
        TextBox7.Text = objDataReader3.Item(3).ToString
        TextBox8.Text = objDataReader3.Item(4).ToString
        TextBox10.Text = objDataReader3.Item(5).ToString
        TextBox12.Text = objDataReader3.Item(6).ToString
        TextBox13.Text = objDataReader3.Item(7).ToString
        TextBox14.Text = objDataReader3.Item(8).ToString
        TextBox11.Text = objDataReader3.Item(9).ToString
        TextBox9.Text = objDataReader3.Item(10).ToString
        ' The logo is loaded only when the stored path is not empty and the file exists. The old
        ' image is disposed first, because Image.FromFile keeps its file locked until the image is
        ' disposed.
        If objDataReader3.Item(11) <> "" Then
            If File.Exists(objDataReader3.Item(11)) Then
                TextBox38.Text = objDataReader3.Item(11)
                If PictureBox1.Image IsNot Nothing Then PictureBox1.Image.Dispose()
                PictureBox1.Image = Image.FromFile(objDataReader3.Item(11))
                Logo = objDataReader3.Item(11)
            End If
        End If
        End If
        objDataReader3.Close()

        TextBox31.Text = ""
        TextBox29.Text = ""
        TextBox30.Text = ""
        TextBox28.Text = ""
        ' An ID of 0 means no invoice. The label joins the ID and columns 2 to 4: ID 15 with 7, 12
        ' and 3 gives "15 - 7/12/3".
        If IDFattura <> 0 And IDFattura.ToString <> "" Then
            strSQL = "SELECT * FROM Fatture WHERE ID=" & IDFattura
            Dim objCommand5 As New MySqlCommand(strSQL, objConnection)
            Dim objDataReader5 As MySqlDataReader
            objDataReader5 = objCommand5.ExecuteReader()
            objDataReader5.Read()
            TextBox31.Text = objDataReader5.Item(0).ToString
            TextBox29.Text = TextBox31.Text & " - " & objDataReader5.Item(2).ToString & "/" & objDataReader5.Item(3).ToString & "/" & objDataReader5.Item(4).ToString
            objDataReader5.Close()
        End If

        ' Built the same way as the invoice label, from the quote ID and its columns 2 to 4.
        If IDPreventivo <> 0 And IDPreventivo.ToString <> "" Then
            strSQL = "SELECT * FROM Preventivi WHERE ID=" & IDPreventivo
            Dim objCommand6 As New MySqlCommand(strSQL, objConnection)
            Dim objDataReader6 As MySqlDataReader
            objDataReader6 = objCommand6.ExecuteReader()
            objDataReader6.Read()
            TextBox30.Text = objDataReader6.Item(0).ToString
            TextBox28.Text = TextBox30.Text & " - " & objDataReader6.Item(2).ToString & "/" & objDataReader6.Item(3).ToString & "/" & objDataReader6.Item(4).ToString
            objDataReader6.Close()
        End If


        ' The grid is cleared first so that Riga, counting from 0, matches the new rows' indexes.
        DataGridView6.Rows.Clear()

        ' The count sets how many times the loop below calls Read. Each pass adds one row and
        ' copies columns 0, 2, 3 and 4; the last one is the path Button14 opens.
        strSQL = "SELECT count(*) FROM ContrattiAllegati WHERE IDcontratto=" & Numero
        Dim objCommand11 As New MySqlCommand(strSQL, objConnection)
        Dim objDataReader11 As MySqlDataReader
        objDataReader11 = objCommand11.ExecuteReader()
        objDataReader11.Read()
        Dim Totale As Integer = objDataReader11.Item(0)
        objDataReader11.Close()

        Dim Riga As Integer

        If Totale > 0 Then
            strSQL = "SELECT * FROM ContrattiAllegati WHERE IDcontratto=" & Numero
            Dim objCommand10 As New MySqlCommand(strSQL, objConnection)
            Dim objDataReader10 As MySqlDataReader
            objDataReader10 = objCommand10.ExecuteReader()
            For Riga = 0 To Totale - 1
                objDataReader10.Read()
                DataGridView6.Rows.Add(1)
                DataGridView6.Item(0, Riga).Value = objDataReader10.Item(0)
                DataGridView6.Item(1, Riga).Value = objDataReader10.Item(2)
                DataGridView6.Item(2, Riga).Value = objDataReader10.Item(3)
                DataGridView6.Item(3, Riga).Value = objDataReader10.Item(4)
            Next
            objDataReader10.Close()
        End If

        ' The connection is closed only on this path. An exception in any query after the first
        ' leaves it open.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged


    End Sub


    ''' <summary>
    ''' Takes the row from CurrentRow, not from e, and copies its columns 1 and 2 to the two boxes.
    ''' </summary>
    Private Sub DataGridView6_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView6.CellClick

        TextBox37.Text = DataGridView6.Item(1, DataGridView6.CurrentRow.Index).Value
        TextBox36.Text = DataGridView6.Item(2, DataGridView6.CurrentRow.Index).Value

    End Sub

    Private Sub DataGridView6_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView6.CellContentClick

    End Sub

    ''' <summary>
    ''' Opens the path in column 3 of the first row whose column 1 equals TextBox37, through the
    ''' shell, so the file's associated program opens it. If no row matches, nothing happens.
    ''' </summary>
    Private Sub Button14_Click(sender As System.Object, e As System.EventArgs) Handles Button14.Click
        Dim Riga As Integer
        For Riga = 0 To DataGridView6.RowCount - 1
            If TextBox37.Text = DataGridView6.Item(1, Riga).Value Then
                Process.Start(New ProcessStartInfo(DataGridView6.Item(3, Riga).Value.ToString) With {.UseShellExecute = True, .Verb = "open"})
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' TextBox31 holds the invoice ID set by EspandiContratto. Empty means no linked invoice.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As System.EventArgs) Handles Button8.Click

        If TextBox31.Text = "" Then Exit Sub

        If (objConnection.State = ConnectionState.Closed) Then objConnection.Open()

        Dim IDGruppo As Integer
        Dim IDClie As Integer
        Dim IDContrCliente As String
        Dim IDIntestazione As Integer
        Dim strSQL As String
        strSQL = "SELECT * FROM Fatture WHERE ID=@ID"
        Dim objCommand As New MySqlCommand(strSQL, objConnection)
        objCommand.Parameters.AddWithValue("@ID", TextBox31.Text)
        Dim objDataReader As MySqlDataReader
        objDataReader = objCommand.ExecuteReader()
        ' The Read result is not checked. If the invoice no longer exists, Item throws and the
        ' connection stays open.
        objDataReader.Read()
        IDGruppo = objDataReader.Item(4)
        IDClie = objDataReader.Item(3)
        IDIntestazione = objDataReader.Item(1)
        IDContrCliente = objDataReader.Item(10)
        objDataReader.Close()

        If (objConnection.State = ConnectionState.Open) Then objConnection.Close()

        ' Closing the default instance and showing it again as an MDI child of Principale runs its
        ' Load first. The combos are set only after that, so Load does not override them.
        VisualFattura.Close()
        VisualFattura.MdiParent() = Principale
        VisualFattura.Show()

        VisualFattura.ComboBox2.Text = IDGruppo.ToString
        VisualFattura.ComboBox11.Text = IDContrCliente.ToString
        VisualFattura.ComboBox1.Text = IDGruppo.ToString
        VisualFattura.ComboBox9.Text = IDClie.ToString
        VisualFattura.ComboBox7.Text = IDIntestazione.ToString

    End Sub

    ''' <summary>
    ''' Does the same as Button8 for the quote in TextBox30, but sets three combos instead of five.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As System.EventArgs) Handles Button7.Click

        If TextBox30.Text = "" Then Exit Sub

        If (objConnection.State = ConnectionState.Closed) Then objConnection.Open()

        Dim IDGruppo As Integer
        Dim IDClie As Integer
        Dim IDIntestazione As Integer
        Dim strSQL As String
        strSQL = "SELECT * FROM Preventivi WHERE ID=@ID"
        Dim objCommand As New MySqlCommand(strSQL, objConnection)
        objCommand.Parameters.AddWithValue("@ID", TextBox30.Text)
        Dim objDataReader As MySqlDataReader
        objDataReader = objCommand.ExecuteReader()
        objDataReader.Read()
        IDGruppo = objDataReader.Item(4)
        IDClie = objDataReader.Item(3)
        IDIntestazione = objDataReader.Item(1)
        objDataReader.Close()

        If (objConnection.State = ConnectionState.Open) Then objConnection.Close()

        VisualPreventivo.Close()
        VisualPreventivo.MdiParent() = Principale
        VisualPreventivo.Show()

        VisualPreventivo.ComboBox1.Text = IDGruppo.ToString
        VisualPreventivo.ComboBox9.Text = IDClie.ToString
        VisualPreventivo.ComboBox7.Text = IDIntestazione.ToString

    End Sub

    Private Sub Button15_Click(sender As Object, e As System.EventArgs) Handles Button15.Click

        ' The old dialog is disposed and a new one is built each time. An empty
        ' Principale.TextBox8 leaves the printer settings unchanged.
        If PrintPreviewDialog1 IsNot Nothing Then PrintPreviewDialog1.Dispose()
        PrintPreviewDialog1 = New PrintPreviewDialog()
        PrintPreviewDialog1.Document = PrintDocument1
        If Principale.TextBox8.Text <> "" Then PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
        PrintPreviewDialog1.ShowDialog()

    End Sub

End Class
