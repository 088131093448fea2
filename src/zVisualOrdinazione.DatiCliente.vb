' Fills a supplier combo box from the Fornitori table and keeps a parallel array that maps each
' combo index to a supplier ID. It then loads the selected supplier's fields, plus the header type
' of the order chosen by number and year, into the form's controls. It also opens a print preview
' whose page count depends on the grid's row count. riempidaticlienti relies on riempicomboclienti
' having filled CLIENTE first, because it looks up the ID by the combo's selected index. Both
' database routines open the shared connection when it is closed and close it before leaving. On
' error they show a message and append a dated line to Error.log beside the executable.
Imports MySql.Data.MySqlClient
Imports System.IO
Partial Public Class zVisualOrdinazione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The connection string is built from Principale's text boxes once, when this form instance is
    ''' created, so later edits to those boxes do not change this connection.
    ''' </summary>
    Dim objConnection As New MySql.Data.MySqlClient.MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' Supplier IDs aligned with ComboBox11 items: slot 0 holds 0 for the placeholder item, and
    ''' slot i+1 holds the ID of the supplier shown at combo index i+1.
    ''' </summary>
    Dim CLIENTE() As Integer
    ''' <summary>
    ''' Both values are set in Button7_Click just before the print preview opens.
    ''' </summary>
    Dim NumeroRighe As Integer, NumPagine As Integer

    Friend WithEvents ComboBox11 As System.Windows.Forms.ComboBox
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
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
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView

    Private Sub riempicomboclienti()
        On Error GoTo errorhandler
        ComboBox11.Items.Clear()
        Dim objCommand As MySql.Data.MySqlClient.MySqlCommand
        Dim objReader As MySql.Data.MySqlClient.MySqlDataReader
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim strSQL As String, Contatore, i As Integer
        strSQL = "SELECT count(*) FROM Fornitori"
        objCommand = New MySql.Data.MySqlClient.MySqlCommand(strSQL, objConnection)
        objReader = objCommand.ExecuteReader
        objReader.Read()
        ' The count is read first so that CLIENTE can be sized before the ordered list is read.
        Contatore = CInt(objReader(0))
        objReader.Close()

        If Contatore > 0 Then
            ComboBox11.Items.Add("Selezionare Fornitore")
            ' ReDim to Contatore gives indices 0 through Contatore, one slot more than there are
            ' suppliers: with 3 suppliers, slots 0..3 hold the placeholder and the three IDs.
            ReDim CLIENTE(Contatore)
            CLIENTE(0) = 0
            strSQL = "SELECT ID,RagioneSociale FROM Fornitori ORDER BY RagioneSociale"
            objCommand = New MySql.Data.MySqlClient.MySqlCommand(strSQL, objConnection)
            objReader = objCommand.ExecuteReader

            ' Each row adds item i+1 and fills CLIENTE(i+1) together, so a combo index always
            ' equals its array index.
            For i = 0 To Contatore - 1
                objReader.Read()
                ComboBox11.Items.Add(objReader(1).ToString)
                CLIENTE(i + 1) = CInt(objReader(0))
            Next
            objReader.Close()
            ComboBox11.SelectedIndex = 0
        Else
            ' With no suppliers, CLIENTE is not resized and no item is selected.
            ComboBox11.Text = "Nessun Fornitore"
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
errorhandler:
        ' The reader is closed before the connection; otherwise the reader could be left open on a
        ' closed connection.
        If Not objReader Is Nothing AndAlso Not objReader.IsClosed Then objReader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' A nonzero Err.Number converts to True, so only a real error is reported and logged.
        If Err.Number Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + ChrW(13) + ChrW(10) + "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath + "\Error.log", Now.Day.ToString + "/" + Now.Month.ToString + "/" + Now.Year.ToString + " Ora:" & Now.Hour & ":" & Now.Minute & " - " + "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " & Err.Description & Chr(13) & Chr(10))
        Else
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If DataGridView1.Rows.Count = 0 Then
            NumPagine = 1
            NumeroRighe = 0
        Else
            NumeroRighe = DataGridView1.Rows.Count
            ' Pages hold 20 rows, and subtracting 0.01 stops an exact multiple from adding a page.
            ' With 40 rows, 1 + 1.99 gives 2 after Int. With 41 rows, 1 + 2.04 gives 3.
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
        End If
        ' A new dialog is created on each click and bound to PrintDocument1.
        PrintPreviewDialog1 = New PrintPreviewDialog
        PrintPreviewDialog1.Document = PrintDocument1
        ' The printer is changed only when Principale.TextBox8 is not empty; otherwise the
        ' document's existing printer setting stays.
        If Principale.TextBox8.Text <> "" Then
            PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
        End If
        PrintPreviewDialog1.ShowDialog()
    End Sub

    Private Sub riempidaticlienti()
        On Error GoTo errorhandler

        'PRELEVO I DATI DEL CLIENTE SELEZIONATO
        Dim strSQL As String
        Dim objCommand As MySql.Data.MySqlClient.MySqlCommand
        Dim objReader As MySql.Data.MySqlClient.MySqlDataReader
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' The ID is looked up through the combo index, so the placeholder at index 0 queries ID 0.
        strSQL = "SELECT * FROM Fornitori WHERE ID=" & CLIENTE(ComboBox11.SelectedIndex) & ""
        objCommand = New MySql.Data.MySqlClient.MySqlCommand(strSQL, objConnection)
        objReader = objCommand.ExecuteReader
        objReader.Read()
        ' Columns are read by ordinal position, so these assignments depend on the column order of
        ' Fornitori, up to column 31 for TextBox22.
        TextBox20.Text = objReader(1).ToString
        TextBox19.Text = objReader(2).ToString
        TextBox21.Text = objReader(3).ToString
        TextBox5.Text = objReader(7).ToString
        TextBox4.Text = objReader(8).ToString
        TextBox3.Text = objReader(9).ToString
        TextBox7.Text = objReader(10).ToString
        TextBox18.Text = objReader(11).ToString
        TextBox8.Text = objReader(17).ToString
        TextBox9.Text = objReader(4).ToString
        ' The integer ID itself is shown here, converted implicitly to text.
        TextBox6.Text = CLIENTE(ComboBox11.SelectedIndex)
        TextBox22.Text = objReader(31).ToString
        objReader.Close()

        'vado a leggere il numero identificativo dell'ordinazione nella tabella Ordinazioni
        strSQL = "SELECT ID FROM Ordinazioni WHERE (Numero=@Numero AND Anno=@Anno)"
        objCommand = New MySql.Data.MySqlClient.MySqlCommand(strSQL, objConnection)
        ' The order is identified by the number in ComboBox7 and the year in ComboBox1, both
        ' passed as parameters rather than concatenated.
        objCommand.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objReader = objCommand.ExecuteReader
        objReader.Read()
        Dim NumeroRif As Integer
        ' The Ordinazioni ID found here is the key matched against the Fattura column of
        ' ClienteOrdinazione below.
        NumeroRif = CInt(objReader(0))
        objReader.Close()


        'vado a vedere se il cliente della ordinazione è diventato un nuovo fornitore
        strSQL = "SELECT Intestazione FROM ClienteOrdinazione WHERE Fattura=" & NumeroRif & ""
        Dim objCommand2 As MySql.Data.MySqlClient.MySqlCommand
        Dim objReader2 As MySql.Data.MySqlClient.MySqlDataReader
        objCommand2 = New MySql.Data.MySqlClient.MySqlCommand(strSQL, objConnection)
        objReader2 = objCommand2.ExecuteReader
        objReader2.Read()
        ' Only the value "R" selects RadioButton1; any other value, including an empty one,
        ' selects RadioButton2.
        If objReader2(0).ToString = "R" Then RadioButton1.Checked = True Else RadioButton2.Checked = True
        objReader2.Close()

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
errorhandler:
        If Err.Number Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + ChrW(13) + ChrW(10) + "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath + "\Error.log", Now.Day.ToString + "/" + Now.Month.ToString + "/" + Now.Year.ToString + " Ora:" & Now.Hour & ":" & Now.Minute & " - " + "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " & Err.Description & Chr(13) & Chr(10))
            ' In this handler the connection is closed only inside the error branch, after the
            ' message and log line are written.
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Else
        End If
    End Sub
End Class
