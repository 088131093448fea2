' Loads the receipt form's customer data from MySQL and opens a print preview sized to the grid's
' rows. riempidaticlienti runs three queries in order on the shared objConnection. The first fills
' the text boxes from the Anagrafica row chosen through CLIENTE. The second finds the receipt ID
' by number and year. The third reads that receipt's Intestazione flag to pick a radio button.
' Button7_Click sets the page and row counters in the form-level fields, then previews
' PrintDocument2 or PrintDocument1 depending on TextBox11's MaxLength.
Imports MySql.Data.MySqlClient
Imports System.IO
Partial Public Class zVisualRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Counters shared between Button7_Click and the print documents; the second preview branch
    ''' resets STARTC, ENDC, RIGHEfatte and RigaI before each preview.
    ''' </summary>
    Dim NumeroRighe, STARTC, ENDC, NumPagine, RIGHEfatte, RigaI, RigheAssegnatePerPagina As Integer

    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView

    Private Sub riempidaticlienti()
        ' Any failure jumps to L0, skipping the remaining queries; the connection is closed there
        ' and the error is shown and logged.
        On Error GoTo L0
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        'dichiaro la connessioni richieste dallUtente
        Dim COMMAND As MySqlCommand
        Dim COMMAND2 As MySqlCommand
        Dim COMMAND3 As MySqlCommand
        Dim READER As MySqlDataReader
        Dim READER2 As MySqlDataReader
        Dim READER3 As MySqlDataReader
        Dim SQLQuery As String
        Dim CliF As Integer
        SQLQuery = "SELECT * FROM Anagrafica WHERE ID=@ID"
        COMMAND = New MySqlCommand(SQLQuery, objConnection)
        COMMAND.Parameters.AddWithValue("@ID", CLIENTE(ComboBox8.SelectedIndex))
        READER = COMMAND.ExecuteReader

        ' If no Anagrafica row matches, the Item reads below raise an error and control goes to
        ' L0.
        READER.Read()

        ' Columns are read by position, so reordering the Anagrafica table changes which box gets
        ' which value.
        TextBox20.Text = READER.Item(1).ToString
        TextBox19.Text = READER.Item(2).ToString
        TextBox21.Text = READER.Item(3).ToString
        TextBox5.Text = READER.Item(7).ToString
        TextBox4.Text = READER.Item(8).ToString
        TextBox3.Text = READER.Item(9).ToString
        TextBox7.Text = READER.Item(10).ToString
        TextBox18.Text = READER.Item(11).ToString
        TextBox8.Text = READER.Item(17).ToString
        TextBox9.Text = READER.Item(4).ToString
        TextBox6.Text = CLIENTE(ComboBox8.SelectedIndex)
        TextBox22.Text = READER.Item(31).ToString
        ' Each reader is closed before the next command runs on the same connection, which allows
        ' only one open reader at a time.
        READER.Close()

        SQLQuery = "SELECT ID FROM RicevuteFiscali WHERE (Numero=@Numero AND Anno=@Anno)"
        COMMAND2 = New MySqlCommand(SQLQuery, objConnection)
        COMMAND2.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        COMMAND2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        READER2 = COMMAND2.ExecuteReader

        READER2.Read()

        ' The first matching receipt's ID links to ClienteRicevutaFiscale.Fattura in the next
        ' query.
        CliF = READER2.Item(0)

        READER2.Close()

        SQLQuery = "SELECT Intestazione FROM ClienteRicevutaFiscale WHERE Fattura=@Fattura"
        COMMAND3 = New MySqlCommand(SQLQuery, objConnection)
        COMMAND3.Parameters.AddWithValue("@Fattura", CliF)
        READER3 = COMMAND3.ExecuteReader

        READER3.Read()

        ' Only "R" checks RadioButton1; any other value, including empty, checks RadioButton2.
        If READER3.Item(0).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If

        READER3.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' Also reached after success; Err.Number is then 0 and nothing is done.
L0:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' MaxLength 36 selects a fixed layout of 20 grid rows per page; otherwise pages are
        ' counted by wrapped description lines.
        If TextBox11.MaxLength = 36 Then

            If DataGridView1.Rows.Count = 0 Then
                NumPagine = 1
                NumeroRighe = 0
            Else
                NumeroRighe = DataGridView1.Rows.Count
                ' The -0.01 keeps exact multiples from adding a page: 20 rows give Int(1.99)=1
                ' page, 21 rows give Int(2.04)=2.
                NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            End If
            PrintPreviewDialog1 = New PrintPreviewDialog
            PrintPreviewDialog1.Document = PrintDocument2
            If Principale.TextBox8.Text <> "" Then
                ' An empty printer name in Principale leaves the document's default printer.
                PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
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
                For i = 0 To DataGridView1.Rows.Count - 1

                    ' Each description in column 3 counts as Int(length/35)+1 lines, so 34
                    ' characters count 1 line and 70 count 3.
                    NumeroRighe = NumeroRighe + (Int(DataGridView1.Rows(i).Cells(3).Value.ToString.Length / 35) + 1)

                Next


                ' Equal counts mean no description wraps, so 20 lines fit a page; any wrapping
                ' drops the page to 14.
                If NumeroRighe = DataGridView1.Rows.Count Then
                    RigheAssegnatePerPagina = 20
                Else
                    RigheAssegnatePerPagina = 14
                End If
                ' For example, 30 lines at 14 per page give Int(1+2.13)=3 pages.
                NumPagine = Int(1 + (NumeroRighe / RigheAssegnatePerPagina - 0.01))
            End If
            PrintPreviewDialog1 = New PrintPreviewDialog
            PrintPreviewDialog1.Document = PrintDocument1
            If Principale.TextBox8.Text <> "" Then
                PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
            End If

            PrintPreviewDialog1.ShowDialog()
        End If
    End Sub
End Class
