' Fills the customer section of a delivery-note form and opens a print preview for it.
' riempidaticlienti looks up the selected supplier record, then the stored heading choice for the
' delivery note picked by number and year, and sets which heading option is shown and checked. All
' queries share one form-level MySQL connection, which is opened on demand and closed on exit or
' error. Button7 works out the row and page counts before the preview is shown.
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Partial Public Class zDelDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The connection string is built once, when the form is created, from the server, database,
    ''' user and password boxes on Principale, so later edits to those boxes do not affect this
    ''' form.
    ''' </summary>
    Dim objConnectionbis As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    Dim NumeroRighe As Integer
    Dim NumPagine As Integer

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

    Private Sub riempidaticlienti()
        ' Any runtime failure, including a query that returns no row, jumps to err_, which closes
        ' the connection and logs the error.
        On Error GoTo err_
        If objConnectionbis.State = ConnectionState.Closed Then objConnectionbis.Open()
        Dim SQLcomandobis As String, objCommandbis As MySqlCommand, objReaderbis As MySqlDataReader
        Dim objCommandtris As MySqlCommand, objReadertris As MySqlDataReader
        Dim objCommandquat As MySqlCommand, objReaderquat As MySqlDataReader
        Dim temp As Integer
        ' The record ID comes from the CLIENTE array at the position of the combo's selected item.
        ' It is concatenated into the SQL rather than passed as a parameter.
        SQLcomandobis = "SELECT * FROM Fornitori WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""
        objCommandbis = New MySqlCommand(SQLcomandobis, objConnectionbis)
        ' Each reader is closed before the next ExecuteReader, because one MySQL connection can
        ' hold only one open reader at a time.
        objReaderbis = objCommandbis.ExecuteReader()
        objReaderbis.Read()
        ' Columns are read by ordinal position, so any change to the column order in Fornitori
        ' shifts every field below.
        TextBox20.Text = objReaderbis(1).ToString      'Ragione sociale
        TextBox19.Text = objReaderbis(2).ToString       'Nome
        TextBox21.Text = objReaderbis(3).ToString       'Cognome
        TextBox3.Text = objReaderbis(7).ToString       'Indirizzo
        TextBox4.Text = objReaderbis(8).ToString       'Citta
        TextBox5.Text = objReaderbis(9).ToString       'Provincia
        TextBox7.Text = objReaderbis(10).ToString      'CodiceFiscale
        TextBox18.Text = objReaderbis(11).ToString       'PartitaIVA
        TextBox8.Text = objReaderbis(17).ToString       'CAP
        TextBox9.Text = objReaderbis(4).ToString       'Note
        TextBox6.Text = CLIENTE(ComboBox8.SelectedIndex)    'Mi serve per prendere le cose relative al cliente
        TextBox22.Text = objReaderbis(31).ToString

        objReaderbis.Close()
        SQLcomandobis = "SELECT ID FROM DDT WHERE (Numero=@Numero AND Anno=@Anno)"
        objCommandtris = New MySqlCommand(SQLcomandobis, objConnectionbis)
        objCommandtris.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommandtris.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objReadertris = objCommandtris.ExecuteReader()
        objReadertris.Read()
        ' temp receives the ID of the delivery note that matches the number in ComboBox7 and the
        ' year in ComboBox1. That ID is the key into ClienteDDT.
        temp = objReadertris(0)
        objReadertris.Close()

        SQLcomandobis = "SELECT Intestazione FROM ClienteDDT WHERE Fattura=" & temp & ""
        objCommandquat = New MySqlCommand(SQLcomandobis, objConnectionbis)
        objReaderquat = objCommandquat.ExecuteReader()
        objReaderquat.Read()
        ' A stored value of "R" selects RadioButton1. Any other value, including empty, selects
        ' RadioButton2.
        If (objReaderquat(0).ToString = "R") Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        objReaderquat.Close()

        ' The choice is shown only when the business name and both personal names are filled. If
        ' only the business name is set, RadioButton1 is forced, and in all other cases
        ' RadioButton2 is forced, overriding the stored value.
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

        If objConnectionbis.State = ConnectionState.Open Then objConnectionbis.Close()
        Exit Sub
err_:
        If (Err.Number <> 0) Then
            If objConnectionbis.State = ConnectionState.Open Then objConnectionbis.Close()
            MsgBox("Unexpected error" + ( _
                   Err.Number.ToString + " in Form " + Me.Name.ToString + _
                   ControlChars.CrLf + "Contattare il Fornitore del Software per segnalare l'errore."))
            ' Each error appends one line to Error.log in the program folder, giving the
            ' day/month/year, the hour:minute, the error number, Err.Erl and the description.
            Dim Filename As String = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(Filename, System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & ControlChars.CrLf)
        Else

        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If DataGridView1.Rows.Count = 0 Then
            NumPagine = 1
            NumeroRighe = 0
        Else
            NumeroRighe = DataGridView1.Rows.Count
            ' The 0.01 keeps exact multiples of 20 from adding a page. For example, 20 rows gives
            ' Int(1.99) = 1, 21 rows gives Int(2.04) = 2, and 40 rows gives Int(2.99) = 2.
            NumPagine = Int(1 + ((DataGridView1.Rows.Count / 20) - 0.01))
        End If

        ' A fresh preview dialog is created on each click, and the previous one is disposed first.
        If PrintPreviewDialog1 IsNot Nothing Then PrintPreviewDialog1.Dispose()
        PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog

        PrintPreviewDialog1.Document = PrintDocument1

        ' The printer named in Principale.TextBox8 is used only when that box is not empty;
        ' otherwise the document keeps its current printer.
        If Principale.TextBox8.Text <> "" Then
            PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
        End If

        PrintPreviewDialog1.ShowDialog()
    End Sub
End Class
