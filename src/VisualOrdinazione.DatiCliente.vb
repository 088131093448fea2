' Loads supplier records from a Jet (Access) database into this form, looks up an order's header
' type, and starts a print preview. riempicomboclienti fills ComboBox11 with supplier names and
' the parallel CLIENTE array with their IDs, so a combo index can be turned into a database ID.
' riempidaticlienti relies on that array to load the selected supplier, then finds the order by
' the number in ComboBox7 and the year in ComboBox1. riempicomboclienti must therefore run first.
' Both database methods share one connection, open it on demand and close it on exit, and write
' any error to Error.log beside the executable.
Imports System.Data.OleDb
Imports System.IO
Partial Public Class VisualOrdinazione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The database path is read from Principale.TextBox5 once, when this form is constructed, so a
    ''' later change to that box does not affect this form.
    ''' </summary>
    Private objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' Maps each ComboBox11 index to a supplier ID; slot 0 holds 0 for the placeholder entry.
    ''' </summary>
    Private CLIENTE() As Integer
    ''' <summary>
    ''' Row and page counts are kept in fields rather than locals so they outlive the Button7 click.
    ''' </summary>
    Private NumeroRighe As Integer
    Private NumPagine As Integer
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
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
        On Error GoTo Err_Handler
        ComboBox11.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim cmd, cmd2 As OleDbCommand
        Dim TestoQuery As String
        ' The row count sets the size of CLIENTE before the rows themselves are read.
        TestoQuery = "SELECT count(*) FROM Fornitori"
        cmd = New OleDbCommand(TestoQuery, objConnection)
        Dim reader As OleDbDataReader
        reader = cmd.ExecuteReader
        Dim y As Integer
        reader.Read()
        y = reader.Item(0)
        reader.Close()
        If y > 0 Then
            ComboBox11.Items.Add("Selezionare Fornitore")
            ' ReDim uses an upper bound, so y suppliers give y+1 slots; for example, 3 suppliers
            ' give indexes 0 to 3, with 0 for the placeholder.
            ReDim CLIENTE(y)
            CLIENTE(0) = 0
            TestoQuery = "SELECT ID,RagioneSociale FROM Fornitori ORDER BY RagioneSociale"
            cmd2 = New OleDbCommand(TestoQuery, objConnection)
            Dim reader2 As OleDbDataReader
            reader2 = cmd2.ExecuteReader
            Dim x As Integer
            ' Names go to combo index x+1 and IDs to CLIENTE(x+1), which keeps the two aligned
            ' behind the placeholder at index 0.
            For x = 0 To y - 1
                reader2.Read()
                ComboBox11.Items.Add(reader2.Item(1).ToString)
                CLIENTE(x + 1) = reader2.Item(0)
            Next
            reader2.Close()
            ComboBox11.SelectedIndex = 0
        Else
            ' With no suppliers, CLIENTE is never resized, so riempidaticlienti has no IDs to look
            ' up.
            ComboBox11.Text = "Nessun Fornitore"
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
' The normal path also falls through to this label, but Err.Number is 0 then, so nothing is
' reported.
Err_Handler:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " + Err.Description & vbCrLf)
        Else

        End If
    End Sub

    Private Sub riempidaticlienti()
        On Error GoTo Err_Handler
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim cmd, cmdRic, cmdrr As OleDbCommand
        Dim TestoQuery As String
        Dim reader, readerRic, readerrr As OleDbDataReader
        ' SelectedIndex is used directly as a CLIENTE index, so choosing the placeholder looks up
        ' ID 0.
        TestoQuery = "SELECT * FROM Fornitori WHERE ID=" + CLIENTE(ComboBox11.SelectedIndex).ToString + ""
        cmd = New OleDbCommand(TestoQuery, objConnection)
        reader = cmd.ExecuteReader
        reader.Read()
        ' Item indexes are column positions from SELECT *, so they depend on the column order of
        ' Fornitori.
        TextBox20.Text = reader.Item(1).ToString
        TextBox19.Text = reader.Item(2).ToString
        TextBox21.Text = reader.Item(3).ToString
        TextBox5.Text = reader.Item(7).ToString
        TextBox4.Text = reader.Item(8).ToString
        TextBox3.Text = reader.Item(9).ToString
        TextBox7.Text = reader.Item(10).ToString
        TextBox18.Text = reader.Item(11).ToString
        TextBox8.Text = reader.Item(17).ToString
        TextBox9.Text = reader.Item(4).ToString
        ' The supplier ID shown here comes from the array, not from the row that was just read.
        TextBox6.Text = CLIENTE(ComboBox11.SelectedIndex)
        TextBox22.Text = reader.Item(31).ToString
        reader.Close()
        Dim lnR As Integer
        TestoQuery = "SELECT ID FROM Ordinazioni WHERE (Numero=? AND Anno=?)"
        cmdRic = New OleDbCommand(TestoQuery, objConnection)
        cmdRic.Parameters.AddWithValue("@Numero", CInt(ComboBox7.Text))
        cmdRic.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
        readerRic = cmdRic.ExecuteReader
        readerRic.Read()
        ' If no order matches Numero and Anno, reading Item fails and control jumps to
        ' Err_Handler, which closes the open readers and the connection.
        lnR = readerRic.Item(0)
        readerRic.Close()

        ' The order's ID is matched against the Fattura column to find its header record.
        TestoQuery = "SELECT Intestazione FROM ClienteOrdinazione WHERE Fattura=" + lnR.ToString + ""
        cmdrr = New OleDbCommand(TestoQuery, objConnection)
        readerrr = cmdrr.ExecuteReader
        readerrr.Read()
        ' Only the value "R" selects RadioButton1; any other value, including an empty one,
        ' selects RadioButton2.
        If readerrr.Item(0).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        readerrr.Close()


        If objConnection.State = ConnectionState.Open Then objConnection.Close()
Err_Handler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " + Err.Description & vbCrLf)
            ' Each reader is closed only if it was created and is still open, because the error
            ' may occur before or after any of them.
            If reader IsNot Nothing AndAlso Not reader.IsClosed Then reader.Close()
            If readerRic IsNot Nothing AndAlso Not readerRic.IsClosed Then readerRic.Close()
            If readerrr IsNot Nothing AndAlso Not readerrr.IsClosed Then readerrr.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Else

        End If
    End Sub




    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' With an empty grid, one page is still produced and no rows are counted.
        If DataGridView1.Rows.Count = 0 Then
            NumPagine = 1
            NumeroRighe = 0
        Else
            NumeroRighe = DataGridView1.Rows.Count
            ' Subtracting 0.01 keeps exact multiples of 20 from adding a page: 20 rows give Int(1
            ' + 0.99) = 1 page, and 21 rows give Int(1 + 1.04) = 2 pages.
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
        End If
        PrintPreviewDialog1 = New PrintPreviewDialog
        PrintPreviewDialog1.Document = PrintDocument1
        ' A printer is chosen only when one is named on the main form; otherwise the document
        ' keeps its current printer settings.
        If My.Forms.Principale.TextBox8.Text <> "" Then
            PrintPreviewDialog1.Document.PrinterSettings.PrinterName = My.Forms.Principale.TextBox8.Text
        End If
        PrintPreviewDialog1.ShowDialog()
    End Sub

End Class
