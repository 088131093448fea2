Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Windows.Forms.LinkLabel

Partial Public Class DelFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Built once, when the form instance is created, from the database path in
    ''' Principale.TextBox5. Changing that path later has no effect on this form. Only
    ''' riempidaticlienti opens and closes the connection.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    Dim CLIENTE() As Integer

    ''' <summary>
    ''' Pagination state that Button7_Click sets before opening the preview. STARTC, ENDC,
    ''' RIGHEfatte and RigaI are reset only on the PrintDocument1 path.
    ''' </summary>
    Dim NumeroRighe As Integer
    Dim STARTC As Integer
    Dim ENDC As Integer
    Dim NumPagine As Integer
    Dim RIGHEfatte As Integer
    Dim RigaI As Integer
    Dim RigheAssegnatePerPagina As Integer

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
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox

    Private Sub riempidaticlienti()
        ' Any error jumps straight to Fine, past the Close at the end; Fine then closes what is still open.
        On Error GoTo Fine
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim stringa1 As String
        ' CLIENTE must hold one ID per ComboBox8 item, in the same order. SelectedIndex -1 raises
        ' an error that ends at Fine.
        Stringa1 = "SELECT * FROM Fornitori WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""
        Dim Comandooleclienti = New OleDbCommand(Stringa1, objConnection)
        Dim myReadere As OleDbDataReader = Comandooleclienti.ExecuteReader()
        ' The return value of Read is ignored. If no Fornitori row has this ID, the Item calls
        ' below raise an error and control jumps to Fine.
        myReadere.Read()
        ' Fields are read by column position, so these indexes depend on the column order of the
        ' Fornitori table.
        TextBox20.Text = myReadere.Item(1).ToString
        TextBox19.Text = myReadere.Item(2).ToString
        TextBox21.Text = myReadere.Item(3).ToString
        TextBox3.Text = myReadere.Item(7).ToString
        TextBox4.Text = myReadere.Item(8).ToString
        TextBox5.Text = myReadere.Item(9).ToString
        TextBox7.Text = myReadere.Item(10).ToString
        TextBox18.Text = myReadere.Item(11).ToString
        TextBox8.Text = myReadere.Item(17).ToString
        TextBox9.Text = myReadere.Item(4).ToString
        TextBox6.Text = CLIENTE(ComboBox8.SelectedIndex)
        If IsDBNull(myReadere.Item(31)) = True Then
            TextBox22.Text = ""
        Else
            TextBox22.Text = myReadere.Item(31).ToString
        End If
        myReadere.Close()

        ' OleDb binds ? placeholders by position and ignores the parameter names. The AddWithValue
        ' calls must stay in the same order as the placeholders: Numero first, then Anno.
        Dim Comandoole2 = New OleDbCommand("SELECT ID FROM FattureR WHERE (Numero=? AND Anno=? AND Numerazione='')", objConnection)
        Comandoole2.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        Comandoole2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim myReader2 As OleDbDataReader = Comandoole2.ExecuteReader()
        myReader2.Read()
        ' Only the first matching invoice is used. If none matches, Item raises an error that ends
        ' at Fine.
        Dim IdFattura As Integer = myReader2.Item(0)
        myReader2.Close()

        Dim Comandoole3 = New OleDbCommand("SELECT Intestazione FROM ClienteFatturaR WHERE Fattura=" & IdFattura & "", objConnection)
        Dim myReader3 As OleDbDataReader = Comandoole3.ExecuteReader()
        myReader3.Read()
        ' An Intestazione of "R" selects RadioButton1. Any other value, including empty, selects
        ' RadioButton2.
        If myReader3.Item(0).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        myReader3.Close()

        ' With TextBox20, TextBox19 and TextBox21 all filled, the choice is shown and keeps the
        ' value loaded above. If TextBox20 is filled but one of the other two is empty, the choice
        ' is hidden and forced to RadioButton1. If TextBox20 is empty, it is hidden and forced to
        ' RadioButton2, overriding the stored Intestazione.
        If TextBox20.Text <> "" And (TextBox19.Text <> "" And TextBox21.Text <> "") Then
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


        ' On the normal path the connection is closed here. Execution then falls into Fine with
        ' Err.Number still 0.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Fine:
        ' Err.Number is non-zero only when Fine is reached through On Error. The error is shown
        ' and a line is appended to Error.log in the application's startup folder.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            My.Computer.FileSystem.WriteAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Str(Err.Number) & " Line:" & Str(Erl) & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf, True)
        Else
        End If
        ' The readers are procedure-scoped, so they are visible here. If the error happened before
        ' one was assigned, it is still Nothing and is skipped.
        If myReadere IsNot Nothing AndAlso Not myReadere.IsClosed Then myReadere.Close()
        If myReader2 IsNot Nothing AndAlso Not myReader2.IsClosed Then myReader2.Close()
        If myReader3 IsNot Nothing AndAlso Not myReader3.IsClosed Then myReader3.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' "Selezionare" is the unselected year value, and the click does nothing.
        If ComboBox1.Text = "Selezionare" Then
            Exit Sub
        End If
        ' TextBox11.MaxLength picks the layout. At 36, PrintDocument2 is used with a fixed 20 rows
        ' per page. Otherwise PrintDocument1 is used, where long descriptions take several lines.
        If TextBox11.MaxLength = 36 Then
            If DataGridView1.Rows.Count = 0 Then
                NumPagine = 1
                NumeroRighe = 0
            Else
                NumeroRighe = DataGridView1.Rows.Count
                ' Subtracting 0.01 stops an exact multiple from adding a page. For 40 rows: 40/20
                ' = 2, minus 0.01 is 1.99, plus 1 is 2.99, so Int gives 2. For 45 rows: 2.25 gives
                ' 3.24, so Int gives 3.
                NumPagine = Int(1 + ((DataGridView1.Rows.Count / 20) - 0.01))
            End If
            ' A fresh preview dialog is created on each click, and the previous one is disposed
            ' first.
            If PrintPreviewDialog1 IsNot Nothing Then PrintPreviewDialog1.Dispose()
            PrintPreviewDialog1 = New PrintPreviewDialog()
            PrintPreviewDialog1.Document = PrintDocument2
            ' An empty printer name in Principale.TextBox8 leaves the document's default printer
            ' in place.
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
                    ' Each row's column 3 text counts as Int(length/35)+1 printed lines. For
                    ' example, 34 characters give 1, 35 give 2 and 70 give 3.
                    NumeroRighe = NumeroRighe + (Int(DataGridView1.Rows(i).Cells(3).Value.ToString.Length / 35) + 1)
                Next
                ' When every row fits on one line, the total equals the row count and 20 per page
                ' is used. Otherwise 14 is used. For example, 30 lines at 14 per page: 30/14 =
                ' 2.14, minus 0.01 plus 1 is 3.13, so there are 3 pages.
                If NumeroRighe = DataGridView1.Rows.Count Then
                    RigheAssegnatePerPagina = 20
                Else
                    RigheAssegnatePerPagina = 14
                End If
                NumPagine = Int(1 + ((NumeroRighe / RigheAssegnatePerPagina) - 0.01))
            End If
            If PrintPreviewDialog1 IsNot Nothing Then PrintPreviewDialog1.Dispose()
            PrintPreviewDialog1 = New PrintPreviewDialog()
            PrintPreviewDialog1.Document = PrintDocument1
            If Principale.TextBox8.Text <> "" Then
                PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
            End If
            PrintPreviewDialog1.ShowDialog()
        End If

    End Sub



End Class
