' Loads a supplier's details and a DDT's header choice from an Access database into the form, and
' opens a print preview of the grid. riempidaticlienti first reads the Fornitori row whose ID is
' stored in CLIENTE at ComboBox8's selected index. It then finds the DDT by the number in
' ComboBox7 and the year in ComboBox1, and sets the radio buttons from that DDT's ClienteDDT
' header flag. The shared objConnection is opened only when needed and closed at the end or on
' error. Button7_Click stores row and page counts, then shows the preview.
Imports System.Data.OleDb.OleDbConnection
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System.io
Imports Microsoft.Office.Interop

Imports MySql.Data.MySqlClient
Imports System.Windows.Forms

Partial Public Class VisualDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The database path is read from Principale.TextBox5 once, when the form is built, so later
    ''' edits to that box do not affect this form.
    ''' </summary>
    Private objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")

    ''' <summary>
    ''' Sized once at construction with an upper bound of NumeroClienti() + 1, and indexed by
    ''' ComboBox8.SelectedIndex below.
    ''' </summary>
    Private CLIENTE(NumeroClienti() + 1) As Integer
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
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView

    Private Sub riempidaticlienti()
        ' Any failure jumps to Err_. On success the code also falls through to Err_, where
        ' Err.Number is 0, so nothing more runs.
        On Error GoTo Err_

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim objCommand4 As OleDbCommand
        Dim MyReader4 As OleDbDataReader
        Dim Query As String
        ' The ID is taken from CLIENTE at ComboBox8's selected position, so both must list
        ' suppliers in the same order.
        Query = "SELECT * FROM Fornitori WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""

        objCommand4 = New OleDbCommand(Query, objConnection)
        MyReader4 = objCommand4.ExecuteReader()
        ' If no supplier matches, reading the columns below raises an error that Err_ handles.
        MyReader4.Read()

        ' Columns are read by position, so these lines depend on Fornitori's column order, and
        ' index 31 needs at least 32 columns.
        TextBox20.Text = MyReader4(1).ToString
        TextBox19.Text = MyReader4(2).ToString
        TextBox21.Text = MyReader4(3).ToString

        TextBox3.Text = MyReader4(7).ToString
        TextBox4.Text = MyReader4(8).ToString
        TextBox5.Text = MyReader4(9).ToString
        TextBox7.Text = MyReader4(10).ToString
        TextBox18.Text = MyReader4(11).ToString
        TextBox8.Text = MyReader4(17).ToString
        TextBox9.Text = MyReader4(4).ToString

        ' Shows the supplier ID itself rather than a database column.
        TextBox6.Text = CLIENTE(ComboBox8.SelectedIndex)
        TextBox22.Text = MyReader4(31).ToString


        MyReader4.Close()

        ' CONTROLLO SE IL Cliente ERA STATA STAMPATO PREVIA RAGIONE-SOCIALE (R)

        Query = "SELECT ID FROM DDT WHERE (Numero=? AND Anno=?)"

        Dim objCommand2 As OleDbCommand
        Dim MyReader2 As OleDbDataReader
        Dim IDDDT As Integer

        objCommand2 = New OleDbCommand(Query, objConnection)
        ' CInt raises an error, caught at Err_, if the combo text is not a number.
        objCommand2.Parameters.AddWithValue("@Numero", CInt(ComboBox7.Text))
        objCommand2.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
        MyReader2 = objCommand2.ExecuteReader()
        MyReader2.Read()
        ' Only the first matching DDT ID is used.
        IDDDT = MyReader2(0)
        MyReader2.Close()


        Query = "SELECT Intestazione FROM ClienteDDT WHERE Fattura=" & IDDDT & ""

        Dim objCommand5 As OleDbCommand
        Dim MyReader5 As OleDbDataReader

        objCommand5 = New OleDbCommand(Query, objConnection)
        MyReader5 = objCommand5.ExecuteReader()
        MyReader5.Read()

        ' Only "R" selects RadioButton1. Any other value, including an empty field, selects
        ' RadioButton2.
        If MyReader5(0).ToString = "R" Then RadioButton1.Checked = True Else RadioButton2.Checked = True

        MyReader5.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

Err_:
        If (Err.Number <> 0) Then
            If MyReader4 IsNot Nothing AndAlso Not MyReader4.IsClosed Then MyReader4.Close()
            If MyReader2 IsNot Nothing AndAlso Not MyReader2.IsClosed Then MyReader2.Close()
            If MyReader5 IsNot Nothing AndAlso Not MyReader5.IsClosed Then MyReader5.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' The log file is appended to, or created if it does not exist.
            Dim strFile As String = Application.StartupPath & "\Error.log"        ' Full path of the text file 
            File.AppendAllText(strFile, "" & Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If DataGridView1.Rows.Count = 0 Then
            ' An empty grid still gives one page.
            NumPagine = 1
            NumeroRighe = 0
        Else
            NumeroRighe = DataGridView1.Rows.Count

            ' This gives 20 rows per page. With 20 rows, 1 + 0.99 = 1.99, which truncates to 1.
            ' With 21 rows, 1 + 1.04 = 2.04, which truncates to 2. The 0.01 stops an exact
            ' multiple of 20 from adding an extra page.
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
        End If

        ' A new dialog is created on each click.
        PrintPreviewDialog1 = New PrintPreviewDialog


        PrintPreviewDialog1.Document = PrintDocument1

        ' An empty printer name leaves the printer settings unchanged.
        If Principale.TextBox8.Text <> "" Then PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text

        PrintPreviewDialog1.ShowDialog()
    End Sub

End Class
