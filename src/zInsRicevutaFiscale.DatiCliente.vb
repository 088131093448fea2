' Loads one customer record into the form's fields, and prepares and shows a print preview whose
' page count depends on the grid's rows. riempidaticlienti reads the Anagrafica row for the
' customer picked in ComboBox1, copies its columns into text boxes, and shows or hides the option
' controls depending on which of three fields are filled. Button7_Click picks one of two print
' documents by TextBox11.MaxLength, sets the row and page counters kept in the class fields, then
' opens a modal preview.
Imports MySql.Data.MySqlClient
Imports MySql.Data
Imports System.Drawing.Printing
Imports System.IO

Partial Public Class zInsRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Row and page counters shared across the class; Button7_Click sets them before each preview.
    ''' </summary>
    Dim NumeroRighe As Integer
    Dim STARTC As Integer
    Dim ENDC As Integer
    Dim NumPagine As Integer

    Dim RIGHEfatte As Integer
    Dim RigaI As Integer
    Dim RigheAssegnatePerPagina As Integer

    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox

    Private Sub riempidaticlienti()
        On Error GoTo Errore

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim objCommand As MySqlCommand
        Dim objReader As MySqlDataReader
        Dim strSQL As String
        strSQL = "SELECT * FROM Anagrafica WHERE ID=@ID"
        objCommand = New MySqlCommand(strSQL, objConnection)
        ' The combo's selected position indexes CLIENTE to get the record ID, so both must stay in
        ' the same order.
        objCommand.Parameters.AddWithValue("@ID", CLIENTE(ComboBox1.SelectedIndex))
        objReader = objCommand.ExecuteReader
        ' The result of Read is not checked; if no row matches, reading an Item raises an error
        ' and control jumps to Errore.
        objReader.Read()

        ' Columns are read by position from SELECT *, so changing the table's column order changes
        ' which value lands in each box.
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
        TextBox6.Text = CLIENTE(ComboBox1.SelectedIndex)
        TextBox22.Text = objReader.Item(31).ToString

        objReader.Close()


        ' If all three fields are filled, the options are shown. If TextBox20 is filled but
        ' another is empty, they are hidden and RadioButton1 is selected. If TextBox20 is empty,
        ' they are hidden and RadioButton2 is selected.
        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then
            PictureBox3.Visible = True
            Label28.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
        ElseIf TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton1.Checked = True
        Else
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton2.Checked = True
        End If

        ' Success path closes the connection, then falls into Errore, where Err.Number 0 does
        ' nothing.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

Errore:
        If Err.Number = 0 Then
        Else
            ' On error, close whatever is still open before reporting.
            If objReader IsNot Nothing AndAlso Not objReader.IsClosed Then objReader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim Applicationpath As String
            Dim sFile As String
            Applicationpath = Application.StartupPath
            sFile = Applicationpath & "\Error.log"
            ' Appends one line to Error.log in the startup folder with date, time, error number
            ' and description.
            File.AppendAllText(sFile, System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & CStr(System.DateTime.Now.Hour) & ":" & CStr(System.DateTime.Now.Minute) & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click

        ' MaxLength 36 selects PrintDocument2 with a fixed 20 rows per page; any other value
        ' selects PrintDocument1 with wrapped-line counting.
        If TextBox11.MaxLength = 36 Then
            If DataGridView1.Rows.Count = 0 Then
                NumPagine = 1
                NumeroRighe = 0
            Else
                NumeroRighe = DataGridView1.Rows.Count
                ' Rounds up: 20 rows give Int(1.99)=1 page and 21 rows give Int(2.04)=2 pages.
                ' Zero rows are handled separately because this formula would give 0.
                NumPagine = Int(1 + ((DataGridView1.Rows.Count / 20) - 0.01))
            End If

            ' A fresh dialog is created for each click and disposed after the modal preview
            ' closes.
            PrintPreviewDialog1 = New PrintPreviewDialog

            PrintPreviewDialog1.Document = PrintDocument2

            ' An empty printer name in Principale leaves the document's current printer unchanged.
            If Principale.TextBox8.Text <> "" Then
                PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
            End If

            PrintPreviewDialog1.ShowDialog()
            PrintPreviewDialog1.Dispose()
        Else
            ' Counters are reset so that each preview starts from the first row.
            STARTC = 0
            ENDC = 0
            RIGHEfatte = 0
            RigaI = 0

            'CALCOLARE NUMERO TOTALE RIGHE
            If DataGridView1.Rows.Count = 0 Then
                NumPagine = 1
                NumeroRighe = 0
            Else
                NumeroRighe = 0
                For I As Integer = 0 To DataGridView1.Rows.Count - 1
                    ' Cell 3 text counts as Int(length/35)+1 lines: 34 characters give 1 line, 70
                    ' characters give Int(2)+1=3.
                    NumeroRighe += Int(DataGridView1.Rows(I).Cells(3).Value.ToString.Length / 35) + 1
                Next

                ' Equal counts mean no row wraps, so 20 lines fit a page; any wrapping lowers the
                ' limit to 14.
                If NumeroRighe = DataGridView1.Rows.Count Then
                    RigheAssegnatePerPagina = 20
                Else
                    RigheAssegnatePerPagina = 14
                End If

                NumPagine = Int(1 + ((NumeroRighe / RigheAssegnatePerPagina) - 0.01))
            End If

            PrintPreviewDialog1 = New PrintPreviewDialog

            PrintPreviewDialog1.Document = PrintDocument1


            If Principale.TextBox8.Text <> "" Then
                PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
            End If

            PrintPreviewDialog1.ShowDialog()
            PrintPreviewDialog1.Dispose()
        End If

    End Sub

End Class
