' Loads a supplier record into the form's text boxes, sets a radio button from the DDT's header
' flag, and prepares a paginated print preview. riempidaticlienti opens the shared connection if
' it is closed and reads the Fornitori row whose ID is held in CLIENTE. It then finds the DDT ID
' from the number and year combo boxes and reads ClienteDDT.Intestazione for that ID. Any runtime
' error jumps to a handler that reports it, appends it to Error.log and closes the connection.
' Button7 sets NumPagine and NumeroRighe before previewing PrintDocument1.
Imports MySql.Data.MySqlClient
Partial Public Class zVisualDDT
    Inherits System.Windows.Forms.Form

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
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView

#Region "Variabili Private"
    ''' <summary>
    ''' The connection string is built once, when the form is constructed, so later edits to
    ''' Principale's fields do not affect this instance.
    ''' </summary>
    Private objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' Upper bound is NumeroClienti() + 1, giving NumeroClienti() + 2 slots.
    ''' </summary>
    Private CLIENTE(NumeroClienti() + 1) As Integer
    Private NumeroRighe As Integer
    Private NumPagine As Integer
#End Region
#Region "Riempi dati clienti"
    ''' <summary>
    ''' Fills the supplier fields. CLIENTE must be index-aligned with ComboBox8's items: the
    ''' selected index picks the Fornitori ID.
    ''' </summary>
    Private Sub riempidaticlienti()
        ' On success, execution falls through to errore with Err.Number 0, so the handler body is
        ' skipped.
        On Error GoTo errore
        If objConnection.State = ConnectionState.Closed Then
            Call objConnection.Open()
        End If

        Dim objCommand As MySqlCommand
        Dim REader As MySqlDataReader
        Dim ssql As String = "SELECT * FROM Fornitori WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""
        objCommand = New MySqlCommand(ssql, objConnection)

        REader = objCommand.ExecuteReader
        ' The Read result is unchecked; if no row matches, the Item access below raises and
        ' control goes to errore.
        REader.Read()
        ' Columns are read by ordinal, so reordering Fornitori's columns changes which value lands
        ' in which box.
        TextBox20.Text = REader.Item(1).ToString
        TextBox19.Text = REader.Item(2).ToString
        TextBox21.Text = REader.Item(3).ToString
        TextBox3.Text = REader.Item(7).ToString
        TextBox4.Text = REader.Item(8).ToString
        TextBox5.Text = REader.Item(9).ToString
        TextBox7.Text = REader.Item(10).ToString
        TextBox18.Text = REader.Item(11).ToString
        TextBox8.Text = REader.Item(17).ToString
        TextBox9.Text = REader.Item(4).ToString
        TextBox6.Text = CLIENTE(ComboBox8.SelectedIndex)
        TextBox22.Text = REader.Item(31).ToString

        ' Only one open reader is allowed per connection, so each reader is closed before the next
        ' command executes.
        REader.Close()
        ssql = "SELECT ID FROM DDT WHERE (Numero=@Numero AND Anno=@Anno)"
        Dim objCommand2 As New MySqlCommand(ssql, objConnection)
        objCommand2.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim objCommand3 As MySqlCommand
        Dim REader2 As MySqlDataReader
        Dim REader3 As MySqlDataReader
        Dim ind As Integer
        REader2 = objCommand2.ExecuteReader
        REader2.Read()
        ' The DDT ID becomes the Fattura key used in ClienteDDT.
        ind = REader2.Item(0)
        REader2.Close()
        ssql = "SELECT Intestazione FROM ClienteDDT WHERE Fattura=" & ind & ""
        objCommand3 = New MySqlCommand(ssql, objConnection)
        REader3 = objCommand3.ExecuteReader
        REader3.Read()
        ' Only "R" selects RadioButton1; any other value, including empty, selects RadioButton2.
        If REader3.Item(0).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        REader3.Close()

        ' This closes the connection on the success path; the error path closes it in the handler.
        If objConnection.State = ConnectionState.Open Then
            Call objConnection.Close()
        End If
errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & _
            "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim NomeFile As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(NomeFile, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End If
        Exit Sub
    End Sub
#End Region
    Private Sub Button7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button7.Click
        If DataGridView1.Rows.Count = 0 Then
            NumPagine = 1
            NumeroRighe = 0
        Else

            NumeroRighe = DataGridView1.Rows.Count
            ' Rounds rows/20 up. For example, 20 rows gives 1 + 1 - 0.01 = 1.99, so one page; 21
            ' rows gives 1 + 1.05 - 0.01 = 2.04, so two pages.
            NumPagine = Int(1 + (((DataGridView1.Rows.Count / 20) - 0.01)))
        End If
        ' A fresh dialog is created on each click and bound to the same PrintDocument1.
        PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog
        PrintPreviewDialog1.Document = PrintDocument1
        ' The default printer is kept unless Principale.TextBox8 holds a name.
        If Principale.TextBox8.Text <> "" Then PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
        Call PrintPreviewDialog1.ShowDialog()
    End Sub
End Class
