' Loads the selected customer's registry data and the stored heading choice for the chosen invoice
' into the form, and opens a print preview with a precomputed page count. riempidaticlienti runs
' three queries in order on one shared connection: the customer row keyed through CLIENTE, then
' the invoice ID from number, year and numbering series, then that invoice's heading flag.
' Button7_Click picks one of two print documents and sets NumPagine and the row counters before
' the preview renders.
Imports MySql.Data.MySqlClient

Partial Public Class zDelFattura
    Inherits System.Windows.Forms.Form

#Region "Dichiarazioni Varabili"
    ''' <summary>
    ''' Built from the Principale text boxes when this form instance is created, so later edits to
    ''' those boxes do not change this connection.
    ''' </summary>
    Private objConnectionbis As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' Anagrafica IDs, one per ComboBox8 item, in the same order.
    ''' </summary>
    Private CLIENTE() As Integer
    Private NumeroRighe As Integer
    Private STARTC As Integer
    Private ENDC As Integer
    Private NumPagine As Integer
    Private RIGHEfatte As Integer
    Private RigaI As Integer
    ''' <summary>
    ''' 20 when no description wraps, 14 when any does; set only on the PrintDocument1 path.
    ''' </summary>
    Private RigheAssegnatePerPagina As Integer
#End Region

    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox

#Region "Riempimento Dati Cliente"

    ''' <summary>
    ''' Each reader is closed before the next command runs, because the single connection carries
    ''' one open reader at a time.
    ''' </summary>
    Private Sub riempidaticlienti()
        'Inizio Modifica Ver. 4.36.7
        On Error GoTo LReportError
        'Fine Modifica Ver. 4.36.7
        If objConnectionbis.State = ConnectionState.Closed Then
            objConnectionbis.Open()
        End If
        Dim objCommand, objCommand2, objCommand3 As MySqlCommand
        Dim objReader, objReader2, objReader3 As MySqlDataReader
        Dim strSQL As String
        Dim CodiceInt As Integer

        ' CLIENTE is indexed by ComboBox8.SelectedIndex, so its entries must line up with the
        ' combo's items.
        strSQL = "SELECT * FROM Anagrafica WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""

        objCommand = New MySqlCommand(strSQL, objConnectionbis)
        ' The result of Read is not checked, so when no row matches, Item raises an error and
        ' control jumps to LReportError.
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        ' Values are read by column position, so reordering the Anagrafica columns would shift
        ' every field below.
        TextBox20.Text = objReader.Item(1).ToString ' Nome
        TextBox19.Text = objReader.Item(2).ToString ' Cognome
        TextBox21.Text = objReader.Item(3).ToString ' Tipo Soggetto
        TextBox3.Text = objReader.Item(7).ToString ' Codice Fiscale
        TextBox4.Text = objReader.Item(8).ToString ' Partita Iva
        TextBox5.Text = objReader.Item(9).ToString ' Indirizzo
        TextBox7.Text = objReader.Item(10).ToString ' Citta
        TextBox18.Text = objReader.Item(11).ToString ' Provincia
        TextBox8.Text = objReader.Item(17).ToString ' Cellulare
        TextBox9.Text = objReader.Item(4).ToString ' Telefono

        ' Shows the Anagrafica ID itself, not a column from the row.
        TextBox6.Text = CLIENTE(ComboBox8.SelectedIndex) ' Codice Cliente

        TextBox22.Text = objReader.Item(31).ToString ' Banca

        objReader.Close()

        'Estrapolo Codice Fattura

        strSQL = "SELECT ID FROM Fatture WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione=@Numerazione)"
        objCommand2 = New MySqlCommand(strSQL, objConnectionbis)
        objCommand2.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objCommand2.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        objReader2 = objCommand2.ExecuteReader()
        objReader2.Read()
        ' Only the first matching ID is used.
        CodiceInt = objReader2.Item(0)
        objReader2.Close()

        strSQL = "SELECT Intestazione FROM ClienteFattura WHERE Fattura=" & CodiceInt & ""
        objCommand3 = New MySqlCommand(strSQL, objConnectionbis)
        objReader3 = objCommand3.ExecuteReader()
        objReader3.Read()
        ' The value "R" selects RadioButton1; any other value, including empty, selects
        ' RadioButton2.
        If objReader3.Item(0).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        objReader3.Close()

        ' The flag read above decides the selection only in the first branch. If TextBox20 is
        ' filled but TextBox19 or TextBox21 is empty, the choice is hidden and forced to
        ' RadioButton1. If TextBox20 is empty, it is hidden and forced to RadioButton2.
        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then
            PictureBox3.Visible = True
            Label29.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
        ElseIf TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then
            PictureBox3.Visible = False
            Label29.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton1.Checked = True
        Else
            PictureBox3.Visible = False
            Label29.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton2.Checked = True
        End If

        ' On success execution falls through to LReportError with Err.Number at 0, so the block
        ' below does nothing.
        If objConnectionbis.State = ConnectionState.Open Then
            objConnectionbis.Close()
        End If

        'inizio Modifica Ver. 4.36.7
LReportError:
        ' Shows a message, appends a timestamped entry with the error number and description to
        ' Error.log in the startup folder, then closes any reader or connection left open.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim fs As String
            fs = Application.StartupPath & "\Error.log"
            'crea il file di testo se non esiste o appende testo se già esiste...
            System.IO.File.AppendAllText(fs, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & Chr(13) & Chr(10))
            If objReader IsNot Nothing AndAlso Not objReader.IsClosed Then objReader.Close()
            If objReader2 IsNot Nothing AndAlso Not objReader2.IsClosed Then objReader2.Close()
            If objReader3 IsNot Nothing AndAlso Not objReader3.IsClosed Then objReader3.Close()
            If objConnectionbis.State = ConnectionState.Open Then objConnectionbis.Close()
        Else
            'Fine Modifica Ver. 4.36.7
        End If
    End Sub
#End Region

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' Nothing is printed while the year combo still shows its placeholder text.
        If ComboBox1.Text = "Selezionare" Then Exit Sub

        ' A MaxLength of 36 selects PrintDocument2, which assumes one printed line per grid row
        ' and 20 rows per page.
        If TextBox11.MaxLength = 36 Then
            If DataGridView1.Rows.Count = 0 Then
                NumPagine = 1
                NumeroRighe = 0
            Else
                NumeroRighe = DataGridView1.Rows.Count
                ' The 0.01 keeps exact multiples from adding a page: 40 rows gives Int(1 + 1.99) =
                ' 2 pages, while 45 rows gives Int(1 + 2.24) = 3.
                NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            End If
            PrintPreviewDialog1 = New PrintPreviewDialog
            PrintPreviewDialog1.Document = PrintDocument2
            ' A printer name entered on Principale overrides the default printer.
            If My.Forms.Principale.TextBox8.Text <> "" Then
                PrintPreviewDialog1.Document.PrinterSettings.PrinterName = My.Forms.Principale.TextBox8.Text
            End If
            PrintPreviewDialog1.ShowDialog()
            Exit Sub
        End If
        ' Reset before every preview so PrintDocument1 starts again from the first row and page.
        STARTC = 0
        ENDC = 0
        RIGHEfatte = 0
        RigaI = 0

        If DataGridView1.Rows.Count = 0 Then
            NumPagine = 1
            NumeroRighe = 0
        Else
            NumeroRighe = 0

            Dim riga As Integer
            For riga = 0 To DataGridView1.Rows.Count - 1
                ' Each row takes Int(length / 35) + 1 printed lines of the column 3 text. For
                ' example, 34 characters give 1 line, 35 give 2 and 70 give 3.
                NumeroRighe = NumeroRighe + (Int(DataGridView1.Rows(riga).Cells(3).Value.ToString.Length / 35) + 1)
            Next

            ' The two counts are equal only when no row wraps.
            If NumeroRighe = DataGridView1.Rows.Count Then
                RigheAssegnatePerPagina = 20
            Else
                RigheAssegnatePerPagina = 14
            End If

            ' For example, 30 lines at 14 per page gives Int(1 + 2.14 - 0.01) = 3 pages.
            NumPagine = Int(1 + (NumeroRighe / RigheAssegnatePerPagina - 0.01))
        End If

        PrintPreviewDialog1 = New PrintPreviewDialog
        PrintPreviewDialog1.Document = PrintDocument1
        If My.Forms.Principale.TextBox8.Text <> "" Then
            PrintPreviewDialog1.Document.PrinterSettings.PrinterName = My.Forms.Principale.TextBox8.Text
        End If
        PrintPreviewDialog1.ShowDialog()
    End Sub

End Class
