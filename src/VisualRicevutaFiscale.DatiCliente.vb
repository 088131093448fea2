' Loads one customer's details from an Access database through OLE DB into the form's controls,
' and opens a print preview whose page count depends on the grid's contents. riempidaticlienti
' opens the shared connection and runs three queries in sequence. The first reads the customer
' whose ID sits in CLIENTE at ComboBox8's index. The second finds the RicevuteFiscali ID matching
' ComboBox7 and ComboBox1, and the third reads that record's Intestazione to choose a radio
' button. The connection is closed at the end or in the error handler. Button7_Click picks one of
' two print documents by TextBox11's MaxLength, computes NumPagine and resets the paging fields
' before showing the preview.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.Web.Mail
Imports System.IO
Imports System.Drawing.Printing

Partial Public Class VisualRicevutaFiscale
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
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' The connection string is built when the form instance is created, so the database path is
    ''' read from Principale.TextBox5 once; later edits there do not reach this form.
    ''' </summary>
    Private objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")

    ''' <summary>
    ''' The upper bound is NumeroClienti() + 1, so the array holds NumeroClienti() + 2 slots (0 to
    ''' NumeroClienti() + 1), sized once at construction.
    ''' </summary>
    Private CLIENTE(NumeroClienti() + 1) As Integer
    Private NumeroRighe As Integer
    Private STARTC As Integer
    Private ENDC As Integer
    Private NumPagine As Integer
    Private RIGHEfatte As Integer
    Private RigaI As Integer
    Private RigheAssegnatePerPagina As Integer
    Private Sub riempidaticlienti()
        ' Any failure below jumps to Errore, which closes the connection.
        On Error GoTo Errore
        If objConnection.State = ConnectionState.Closed Then

            objConnection.Open()
        End If
        Dim strSQL As String
        ' CLIENTE is indexed by ComboBox8's position, so it must stay parallel to that list's
        ' items. A SelectedIndex of -1 raises an error.
        strSQL = "SELECT * FROM Anagrafica WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""
        Dim objCommand As New OleDbCommand(strSQL, objConnection)
        Dim objCommand1 As OleDbCommand
        Dim objCommand2 As OleDbCommand
        Dim objDataReader As OleDbDataReader
        Dim objDataReader1 As OleDbDataReader
        Dim objDataReader2 As OleDbDataReader
        Dim Fattura As Integer
        ' Read's result is not checked, so if no row matches, the field reads below raise an error
        ' and control jumps to Errore.
        objDataReader = objCommand.ExecuteReader()
        objDataReader.Read()

        ' Columns are read by ordinal, so this mapping depends on Anagrafica's column order;
        ' ordinal 31 needs at least 32 columns.
        TextBox20.Text = objDataReader(1).ToString()
        TextBox19.Text = objDataReader(2).ToString()
        TextBox21.Text = objDataReader(3).ToString()
        TextBox5.Text = objDataReader(7).ToString()
        TextBox4.Text = objDataReader(8).ToString()



        TextBox3.Text = objDataReader(9).ToString()
        TextBox7.Text = objDataReader(10).ToString
        TextBox18.Text = objDataReader(11).ToString
        TextBox8.Text = objDataReader(17).ToString
        TextBox9.Text = objDataReader(4).ToString
        TextBox6.Text = CLIENTE(ComboBox8.SelectedIndex)
        TextBox22.Text = objDataReader(31).ToString
        objDataReader.Close()
        ' OLE DB binds ? placeholders by the order parameters are added, so ComboBox7 feeds Numero
        ' and ComboBox1 feeds Anno.
        strSQL = "SELECT ID FROM RicevuteFiscali WHERE (Numero=? AND Anno=?)"
        objCommand1 = New OleDbCommand(strSQL, objConnection)
        objCommand1.Parameters.AddWithValue("?", ComboBox7.Text)
        objCommand1.Parameters.AddWithValue("?", ComboBox1.Text)
        objDataReader1 = objCommand1.ExecuteReader()
        objDataReader1.Read()
        ' Only the first matching row's ID is used.
        Fattura = objDataReader1(0)
        objDataReader1.Close()
        strSQL = "SELECT Intestazione FROM ClienteRicevutaFiscale WHERE Fattura=" & Fattura & ""
        objCommand2 = New OleDbCommand(strSQL, objConnection)
        objDataReader2 = objCommand2.ExecuteReader()
        objDataReader2.Read()
        ' Only the exact value "R" checks RadioButton1; any other text, including an empty field,
        ' checks RadioButton2.
        If objDataReader2(0).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        objDataReader2.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' The normal path also falls into this label; Err.Number is then 0, which equals Nothing for an
' Integer, so the block is skipped.
Errore:
        If Err.Number <> Nothing Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString _
                      & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim outputFileName As String
            outputFileName = Application.StartupPath & "\Error.log"
            ' AppendAllText creates Error.log if absent; hour and minute are written unpadded,
            ' e.g. 9:5.
            System.IO.File.AppendAllText(outputFileName, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " " & "Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' MaxLength 36 selects PrintDocument2 with a fixed 20 rows per page; any other value uses
        ' PrintDocument1 with wrapped-line counting.
        If TextBox11.MaxLength = 36 Then
            If DataGridView1.Rows.Count = 0 Then
                ' An empty grid needs this branch: the formula would give Int(1 + (0 - 0.01)) = 0
                ' pages.
                NumPagine = 1
                NumeroRighe = 0
            Else
                NumeroRighe = DataGridView1.Rows.Count
                ' Subtracting 0.01 before Int gives a ceiling: 40 rows gives Int(2.99) = 2 pages,
                ' 41 rows gives Int(3.04) = 3.
                NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            End If
            PrintPreviewDialog1 = New PrintPreviewDialog()
            PrintPreviewDialog1.Document = PrintDocument2
            ' A non-empty printer name from Principale is applied; otherwise the document keeps
            ' its default printer.
            If My.Forms.Principale.TextBox8.Text <> "" Then
                PrintPreviewDialog1.Document.PrinterSettings.PrinterName = My.Forms.Principale.TextBox8.Text
            End If
            PrintPreviewDialog1.ShowDialog()
        Else

            STARTC = 0
            ENDC = 0
            RIGHEfatte = 0
            RigaI = 0
            If DataGridView1.Rows.Count = 0 Then
                NumPagine = 1
                NumeroRighe = 0
            Else
                NumeroRighe = 0
                For i As Integer = 0 To DataGridView1.Rows.Count - 1

                    ' Each row counts as Int(length / 35) + 1 printed lines: 34 characters give 1,
                    ' 35 give 2. Cell 3 must hold a value, since ToString is called on it
                    ' directly.
                    NumeroRighe = NumeroRighe + (Int(DataGridView1.Rows(i).Cells(3).Value.ToString.Length / 35) + 1)
                Next
                ' The totals match only when every description fits on one line; then 20 lines fit
                ' per page, otherwise 14.
                If NumeroRighe = DataGridView1.Rows.Count Then
                    RigheAssegnatePerPagina = 20
                Else
                    RigheAssegnatePerPagina = 14
                End If

                ' E.g. 30 lines at 14 per page: 30 / 14 = 2.14, minus 0.01 plus 1 is 3.13, so Int
                ' gives 3 pages.
                NumPagine = Int(1 + ((NumeroRighe / RigheAssegnatePerPagina) - 0.01))
            End If
            PrintPreviewDialog1 = New PrintPreviewDialog()
            PrintPreviewDialog1.Document = PrintDocument1
            If My.Forms.Principale.TextBox8.Text <> "" Then
                PrintPreviewDialog1.Document.PrinterSettings.PrinterName = My.Forms.Principale.TextBox8.Text
            End If
            PrintPreviewDialog1.ShowDialog()
        End If
    End Sub

End Class
