' Loads the selected customer's record from the Fornitori table into the form's text boxes. It
' then finds the DDT by number and year and reads that DDT's header setting into the two radio
' buttons. Whether the header controls are shown depends on which name fields came back filled.
' The print button works out row and page counts for the grid, then opens a print preview of
' PrintDocument1. Both routines share the connection field and the two counters declared in the
' printing region.
Imports System.IO
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing

Partial Public Class zModDDT
    Inherits System.Windows.Forms.Form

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


#Region "variabili per la stampa"
    ''' <summary>
    ''' The connection string is built from the Principale form's text boxes once, when this form
    ''' instance is created; later edits on Principale do not reach this connection.
    ''' </summary>
    Dim objConnectionbis As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' Both are set by Button7_Click just before the preview is shown.
    ''' </summary>
    Dim NumeroRighe, NumPagine As Integer
#End Region


#Region "Private Sub riempidaticlienti"
    ''' <summary>
    ''' Runs three queries one after another on the shared connection, closing each reader before
    ''' the next command executes, because a MySqlConnection allows only one open reader at a time.
    ''' </summary>
    Private Sub riempidaticlienti()
        On Error GoTo ErrHandler

        If objConnectionbis.State = ConnectionState.Closed Then objConnectionbis.Open()

        Dim sSQLa As String
        Dim strSelect1 As String
        Dim objCommand As MySqlCommand
        Dim objReader As MySqlDataReader
        Dim objCommand1 As MySqlCommand
        Dim objReader1 As MySqlDataReader
        Dim objCommand11 As MySqlCommand
        Dim objReader11 As MySqlDataReader

        Dim chk As String
        Dim IDD As Integer

        sSQLa = "SELECT * FROM Fornitori WHERE ID=@ID"
        objCommand = New MySqlCommand(sSQLa, objConnectionbis)
        ' CLIENTE maps the position selected in ComboBox8 to the Fornitori ID, so it must stay in
        ' step with that combo's item list.
        objCommand.Parameters.AddWithValue("@ID", CLIENTE(ComboBox8.SelectedIndex))
        objReader = objCommand.ExecuteReader
        objReader.Read()

        ' Columns are read by ordinal position, so these assignments depend on the column order of
        ' the Fornitori table.
        TextBox20.Text = objReader.Item(1).ToString
        TextBox19.Text = objReader.Item(2).ToString
        TextBox21.Text = objReader.Item(3).ToString
        TextBox3.Text = objReader.Item(7).ToString
        TextBox4.Text = objReader.Item(8).ToString
        TextBox5.Text = objReader.Item(9).ToString
        TextBox7.Text = objReader.Item(10).ToString
        TextBox18.Text = objReader.Item(11).ToString
        TextBox8.Text = objReader.Item(17).ToString
        TextBox9.Text = objReader.Item(4).ToString
        TextBox6.Text = CLIENTE(ComboBox8.SelectedIndex)
        TextBox22.Text = objReader.Item(31).ToString


        'REPARTO
        objReader.Close()
        ' The DDT's ID, looked up from the number and year shown in the combo boxes, is the key
        ' used in ClienteDDT's Fattura column.
        strSelect1 = "SELECT ID FROM DDT WHERE (Numero=@Numero AND Anno=@Anno)"
        objCommand11 = New MySqlCommand(strSelect1, objConnectionbis)
        objCommand11.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand11.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objReader11 = objCommand11.ExecuteReader
        objReader11.Read()
        IDD = objReader11.Item(0)
        objReader11.Close()

        sSQLa = "SELECT Intestazione FROM ClienteDDT WHERE Fattura=@Fattura"
        objCommand1 = New MySqlCommand(sSQLa, objConnectionbis)
        objCommand1.Parameters.AddWithValue("@Fattura", IDD)
        objReader1 = objCommand1.ExecuteReader
        objReader1.Read()

        chk = objReader1.Item(0).ToString

        ' "R" selects RadioButton1; any other value, including an empty one, selects RadioButton2.
        If chk = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        objReader1.Close()

        ' Three cases. If all three name fields are filled, the choice is shown as loaded. If
        ' TextBox20 is filled but another is empty, the controls are hidden and RadioButton1 is
        ' forced. Otherwise they are hidden and RadioButton2 is forced, overriding the stored
        ' value.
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

        ' On success, execution falls through into ErrHandler, where Err.Number is 0, so nothing
        ' more happens.
        If objConnectionbis.State = ConnectionState.Open Then objConnectionbis.Close()


ErrHandler:   'termine della tabella D.D.T.
        ' On any error, the user is told, a line is appended to Error.log in the startup folder,
        ' and the connection is closed.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim file As System.IO.StreamWriter

            file = My.Computer.FileSystem.OpenTextFileWriter(Application.StartupPath & "\Error.log", True)
            file.WriteLine(Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description)
            file.Close()
            If objConnectionbis.State = ConnectionState.Open Then objConnectionbis.Close()
        Else

        End If

    End Sub
#End Region

#Region "Btn_stampa"

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click

        ' An empty grid still yields one page. Otherwise pages hold 20 rows: 20 rows gives Int(1 +
        ' 1 − 0.01) = 1, and 21 rows gives Int(1 + 1.05 − 0.01) = 2.
        If DataGridView1.Rows.Count = 0 Then
            NumPagine = 1
            NumeroRighe = 0
        Else
            NumeroRighe = DataGridView1.Rows.Count
            NumPagine = Int(1 + ((DataGridView1.Rows.Count / 20) - 0.01))
        End If
        ' A fresh dialog is created on each click and disposed once the preview closes.
        PrintPreviewDialog1 = New PrintPreviewDialog

        PrintPreviewDialog1.Document = PrintDocument1

        ' The printer is overridden only when Principale.TextBox8 is filled; otherwise the
        ' document keeps its current printer setting.
        If Principale.TextBox8.Text <> "" Then
            PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
        End If

        PrintPreviewDialog1.ShowDialog()
        PrintPreviewDialog1.Dispose()


    End Sub
#End Region

End Class
