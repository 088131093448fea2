' Fills the supplier and heading part of an invoice form, then opens a print preview of it.
' riempidaticlienti reads the supplier chosen in ComboBox8 through the CLIENTE ID array, finds the
' invoice by number and year, and checks the heading radio button from that invoice's stored
' value. It opens objConnectionbis itself and closes it on both the normal and the error path.
' Button7_Click sets the page and row counter fields before the preview dialog runs PrintDocument1
' or PrintDocument2.
Imports MySql.Data.MySqlClient.MySqlConnection
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Web.HttpUtility


Partial Public Class zDelFatturaR
    Inherits System.Windows.Forms.Form

    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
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


    ''' <summary>
    ''' The connection string is built once, from the Principale text boxes as they stand when this
    ''' form instance is created. Editing those boxes later does not change this connection.
    ''' </summary>
    Dim objConnectionbis As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' Index i holds the Fornitori ID of ComboBox8's item i, so the two must be filled together and
    ''' kept the same length.
    ''' </summary>
    Dim CLIENTE As Integer()
    ''' <summary>
    ''' Total printed lines. It equals the grid row count in the simple layout and the sum of
    ''' wrapped description lines in the detailed one.
    ''' </summary>
    Dim NumeroRighe As Integer
    ''' <summary>
    ''' These counters are zeroed by Button7_Click before each detailed preview, so every preview
    ''' starts from the first row.
    ''' </summary>
    Dim STARTC As Integer
    Dim ENDC As Integer
    Dim NumPagine As Integer
    Dim RIGHEfatte As Integer
    Dim RigaI As Integer
    Dim RigheAssegnatePerPagina As Integer


    ''' <summary>
    ''' Runs under On Error GoTo L0. A missing supplier, invoice or heading row makes Item raise an
    ''' error, and control jumps to L0. Fields already filled before that point keep their new
    ''' values.
    ''' </summary>
    Private Sub riempidaticlienti()
        On Error GoTo L0
        ' Opens only when closed, so a connection that is already open is reused rather than
        ' opened twice.
        If objConnectionbis.State = ConnectionState.Closed Then objConnectionbis.Open()


        Dim Cserver1 As MySqlCommand
        Dim Cserver2 As MySqlCommand
        Dim Cserver3 As MySqlCommand

        Dim Sserver As String
        Dim Rserver1 As MySqlDataReader
        Dim Rserver2 As MySqlDataReader
        Dim Rserver3 As MySqlDataReader

        Dim idfatt As Integer

        ' CLIENTE must hold supplier IDs in the same order as ComboBox8's items. Fields are read
        ' by column position, so a change to the Fornitori column order moves data into the wrong
        ' boxes.
        Sserver = "SELECT * FROM Fornitori WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""
        Cserver1 = New MySqlCommand(Sserver, objConnectionbis)
        Rserver1 = Cserver1.ExecuteReader
        Rserver1.Read()

        TextBox20.Text = Rserver1.Item(1).ToString
        TextBox19.Text = Rserver1.Item(2).ToString
        TextBox21.Text = Rserver1.Item(3).ToString
        TextBox3.Text = Rserver1.Item(7).ToString
        TextBox4.Text = Rserver1.Item(8).ToString
        TextBox5.Text = Rserver1.Item(9).ToString
        TextBox7.Text = Rserver1.Item(10).ToString
        TextBox18.Text = Rserver1.Item(11).ToString
        TextBox8.Text = Rserver1.Item(17).ToString
        TextBox9.Text = Rserver1.Item(4).ToString
        ' Shows the supplier ID itself, not a column from the query.
        TextBox6.Text = CLIENTE(ComboBox8.SelectedIndex)
        TextBox22.Text = Rserver1.Item(31).ToString
        Rserver1.Close()

        ' The invoice is found by number and year among those without a series, as they are listed.
        Sserver = "SELECT ID FROM FattureR WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione='')"
        Cserver3 = New MySqlCommand(Sserver, objConnectionbis)
        Cserver3.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        Cserver3.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Rserver3 = Cserver3.ExecuteReader
        Rserver3.Read()
        ' Invoices that have a series are never matched here, because Numerazione must be empty.
        idfatt = Rserver3.Item(0)
        Rserver3.Close()

        Sserver = "SELECT Intestazione FROM ClienteFatturaR WHERE Fattura=" & idfatt & ""
        Cserver2 = New MySqlCommand(Sserver, objConnectionbis)
        Rserver2 = Cserver2.ExecuteReader
        Rserver2.Read()

        ' Only the exact value "R" selects RadioButton1. Any other value, including an empty one,
        ' selects RadioButton2.
        If Rserver2.Item(0).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        Rserver2.Close()

        ' When all three fields are filled, the stored choice is shown and can be changed. When
        ' only TextBox20 is filled, the choice is hidden and forced to RadioButton1. When
        ' TextBox20 is empty, it is hidden and forced to RadioButton2. The forced cases override
        ' the value read from ClienteFatturaR.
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
        ' After this the normal path falls into L0 with Err.Number equal to 0, so nothing else
        ' runs.
        If objConnectionbis.State = ConnectionState.Open Then objConnectionbis.Close()

L0:
        ' Closes whatever is still open, then reports the error and appends one line to Error.log
        ' in the application's startup folder.
        If Err.Number Then
            If Rserver1 IsNot Nothing AndAlso Not Rserver1.IsClosed Then Rserver1.Close()
            If Rserver2 IsNot Nothing AndAlso Not Rserver2.IsClosed Then Rserver2.Close()
            If Rserver3 IsNot Nothing AndAlso Not Rserver3.IsClosed Then Rserver3.Close()
            If objConnectionbis.State = ConnectionState.Open Then objConnectionbis.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path As String
            path = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(path, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim i As Integer

        ' Does nothing while the year combo still shows its "Selezionare" placeholder.
        If ComboBox1.Text <> "Selezionare" Then
            ' A MaxLength of 36 chooses the simple layout on PrintDocument2. Any other value uses
            ' PrintDocument1 with wrapped description lines.
            If TextBox11.MaxLength = 36 Then
                If DataGridView1.Rows.Count = 0 Then
                    NumPagine = 1
                    NumeroRighe = 0
                Else
                    NumeroRighe = DataGridView1.Rows.Count
                    ' With 20 rows per page, the 0.01 stops exact multiples from adding a page.
                    ' For 20 rows, 1 + 0.99 = 1.99 gives 1 page; for 21 rows, 1 + 1.04 = 2.04
                    ' gives 2 pages.
                    NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
                End If
                ' A fresh dialog is made each time, and the previous one is disposed first.
                If PrintPreviewDialog1 IsNot Nothing Then PrintPreviewDialog1.Dispose()
                PrintPreviewDialog1 = New PrintPreviewDialog
                PrintPreviewDialog1.Document = PrintDocument2
                ' An empty printer name leaves the document on the system default printer.
                If Principale.TextBox8.Text <> "" Then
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
                        ' Each description in column 3 counts as Int(length/35)+1 lines. A length
                        ' of 34 counts 1 line, 35 counts 2 and 70 counts 3.
                        NumeroRighe = NumeroRighe + (Int(DataGridView1.Rows(i).Cells(3).Value.ToString.Length / 35) + 1)
                    Next

                    ' When every description fits on one line, 20 rows fit on a page. If any
                    ' description wraps, the page allowance drops to 14 lines.
                    If NumeroRighe = DataGridView1.Rows.Count Then
                        RigheAssegnatePerPagina = 20
                    Else
                        RigheAssegnatePerPagina = 14
                    End If

                    ' For example, 30 lines at 14 per page give 30/14 - 0.01 = 2.13, plus 1 is
                    ' 3.13, so 3 pages.
                    NumPagine = Int(1 + (NumeroRighe / RigheAssegnatePerPagina - 0.01))
                End If
                If PrintPreviewDialog1 IsNot Nothing Then PrintPreviewDialog1.Dispose()
                PrintPreviewDialog1 = New PrintPreviewDialog
                PrintPreviewDialog1.Document = PrintDocument1
                If Principale.TextBox8.Text <> "" Then
                    PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
                End If
                PrintPreviewDialog1.ShowDialog()
            End If

        End If
    End Sub

End Class
