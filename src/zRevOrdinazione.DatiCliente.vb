' Fills the order-revision form with the selected customer's record and the order's heading
' choice, and opens a print preview of the order rows. riempidaticlienti runs three queries in
' turn on one shared connection. The first reads the customer from Fornitori by the ID that
' CLIENTE maps from ComboBox8's selected index. The second finds the order's ID in Ordinazioni by
' number and year, and the third reads Intestazione from ClienteOrdinazione for that ID. CLIENTE
' must line up with ComboBox8's items before the call. Button7_Click sets the page and row counts,
' then shows PrintDocument1 in a fresh preview dialog.
Imports MySql.Data.MySqlClient

Partial Public Class zRevOrdinazione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The connection string is built once, when the form instance is created, so later edits to
    ''' Principale's text boxes reach only new instances of this form.
    ''' </summary>
    Dim objConnectionbis As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' Maps a ComboBox8 index to a Fornitori ID; an index of -1 or one beyond the array raises an
    ''' error that goes to Err_Handler.
    ''' </summary>
    Dim CLIENTE() As Integer
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox

    Private Sub riempidaticlienti()
        On Error GoTo Err_Handler
        ' The connection is opened only when closed, and both the normal path and the handler
        ' close it, so every call starts from a closed connection.
        If objConnectionbis.State = ConnectionState.Closed Then
            objConnectionbis.Open()
        End If

        Dim QUERY_API As String
        Dim cmd1, cmd2, cmd3 As MySqlCommand
        Dim rd1, rd2, rd3 As MySqlDataReader, nFatt As Integer
        '--------------------------- ricavo i dati del cliente -------------------------------------------
        QUERY_API = "SELECT * FROM Fornitori WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""
        cmd1 = New MySqlCommand(QUERY_API, objConnectionbis)
        rd1 = cmd1.ExecuteReader
        ' The result of Read is not checked; with no matching row, Item throws and control jumps
        ' to Err_Handler.
        rd1.Read()
        ' Columns are read by position from SELECT *, so reordering the table's columns shifts
        ' which value lands in which text box.
        TextBox20.Text = rd1.Item(1).ToString
        TextBox19.Text = rd1.Item(2).ToString
        TextBox21.Text = rd1.Item(3).ToString
        TextBox3.Text = rd1.Item(7).ToString
        TextBox4.Text = rd1.Item(8).ToString
        TextBox5.Text = rd1.Item(9).ToString
        TextBox7.Text = rd1.Item(10).ToString
        TextBox18.Text = rd1.Item(11).ToString
        TextBox8.Text = rd1.Item(17).ToString
        TextBox9.Text = rd1.Item(4).ToString
        TextBox6.Text = CLIENTE(ComboBox8.SelectedIndex)
        TextBox22.Text = rd1.Item(31).ToString
        rd1.Close()
        '-----------------------------------------recupero il numero della fattura relativa all'ordine aperto in revisione
        QUERY_API = "SELECT ID FROM Ordinazioni WHERE (Numero=@Numero AND Anno=@Anno)"
        cmd2 = New MySqlCommand(QUERY_API, objConnectionbis)
        cmd2.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmd2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        rd2 = cmd2.ExecuteReader
        rd2.Read()
        ' The order's ID is the key matched against the Fattura column in the next query.
        nFatt = rd2.Item(0)
        rd2.Close()
        '--------------------------------------------------------
        QUERY_API = "SELECT Intestazione FROM ClienteOrdinazione WHERE Fattura=" & nFatt & ""
        cmd3 = New MySqlCommand(QUERY_API, objConnectionbis)
        rd3 = cmd3.ExecuteReader
        rd3.Read()
        ' Only the exact value "R" selects RadioButton1; any other value, including empty, selects
        ' RadioButton2.
        If rd3.Item(0).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        rd3.Close()
        '---------------------------------------------------------------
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

        If objConnectionbis.State = ConnectionState.Open Then
            objConnectionbis.Close()
        End If

        Exit Sub
Err_Handler:
        If Err.Number <> 0 Then
            '------------MESSAGGIO A VIDEO-----------------------
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            '------------File Error.log------------------------------------------------------------------
            Dim SaveDirectoryLOG As String = Application.StartupPath & "\" & "Error.log"
            System.IO.File.AppendAllText(SaveDirectoryLOG, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() _
              & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            '-------------------------------------------------------------------------------------------
            If rd1 IsNot Nothing AndAlso Not rd1.IsClosed Then rd1.Close()
            If rd2 IsNot Nothing AndAlso Not rd2.IsClosed Then rd2.Close()
            If rd3 IsNot Nothing AndAlso Not rd3.IsClosed Then rd3.Close()
            If objConnectionbis IsNot Nothing AndAlso objConnectionbis.State = ConnectionState.Open Then
                objConnectionbis.Close()
            End If
            Exit Sub
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If DataGridView1.Rows.Count = 0 Then
            NumPagine = 1
            NumeroRighe = 0
        Else
            NumeroRighe = DataGridView1.Rows.Count
            ' This gives 20 rows per page. For 20 rows, 1 + (1 - 0.01) = 1.99, which truncates to
            ' 1 page. For 21 rows, 1 + (1.05 - 0.01) = 2.04, which gives 2 pages.
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
        End If
        ' A new dialog is created on each click, and the previous one is disposed first.
        If PrintPreviewDialog1 IsNot Nothing Then PrintPreviewDialog1.Dispose()
        PrintPreviewDialog1 = New PrintPreviewDialog
        PrintPreviewDialog1.Document = PrintDocument1
        ' Any non-empty printer name in Principale.TextBox8 replaces the default printer.
        If Principale.TextBox8.Text <> "" Then 'se è scritto qualcosa nel campo stampante, forzo la stampante a quella del database
            PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
        End If
        PrintPreviewDialog1.ShowDialog()

    End Sub

End Class
