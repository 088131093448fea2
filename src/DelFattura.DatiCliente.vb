' Fills a form's client fields for the chosen invoice and opens a print preview. riempidaticlienti
' reads the selected client's Anagrafica row through the shared Jet connection. It then finds the
' invoice ID from the number, year and numbering combos and uses that ID to pick the heading radio
' button. Finally it decides which heading controls are visible. Button7_Click stores the row and
' page counts in class-level fields, then hands one of two print documents to a new preview
' dialog, choosing by TextBox11's MaxLength.
Imports System
Imports System.Data
Imports System.Math
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.IO
Imports System.Windows.Forms

Partial Public Class DelFattura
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
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' The database path is read from Principale.TextBox5 when this form instance is created, so a
    ''' later change to that box only applies to a new instance.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    Private CLIENTE() As Integer
    ''' <summary>
    ''' Paging state is set by Button7_Click before a preview is shown and kept at class level so it
    ''' outlives the click.
    ''' </summary>
    Dim NumeroRighe, STARTC, ENDC, NumPagine, RIGHEfatte, RigaI, RigheAssegnatePerPagina As Integer
    Private Sub riempidaticlienti()
        ' Any failure jumps to errorhandler. A successful run also falls through to that label,
        ' where Err.Number is 0 and the sub exits.
        On Error GoTo errorhandler 'procedura Analisi errore
        ' The connection is opened only when closed, so a call made while it is already open
        ' reuses it.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sSQLit As String, cmdit, cmdid, cmdF As OleDbCommand
        Dim drit, drid, drF As OleDbDataReader
        Dim IDFATT As Integer
        ' CLIENTE is indexed by the combo's SelectedIndex, so it must stay in the same order as
        ' ComboBox8's items.
        sSQLit = "SELECT * FROM Anagrafica WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""
        cmdit = New OleDbCommand(sSQLit, objConnection)
        drit = cmdit.ExecuteReader()
        ' Read's result is not checked; if the ID has no row, the Item calls below raise and
        ' control goes to errorhandler.
        drit.Read()
        ' Columns are read by ordinal, so these assignments depend on the Anagrafica column order.
        ' ToString turns DBNull into an empty string.
        TextBox20.Text = drit.Item(1).ToString
        TextBox19.Text = drit.Item(2).ToString
        TextBox21.Text = drit.Item(3).ToString
        TextBox3.Text = drit.Item(7).ToString
        TextBox4.Text = drit.Item(8).ToString
        TextBox5.Text = drit.Item(9).ToString
        TextBox7.Text = drit.Item(10).ToString
        TextBox18.Text = drit.Item(11).ToString
        TextBox8.Text = drit.Item(17).ToString
        TextBox9.Text = drit.Item(4).ToString
        TextBox6.Text = CLIENTE(ComboBox8.SelectedIndex)
        TextBox22.Text = drit.Item(31).ToString
        drit.Close()
        ' OleDb binds ? placeholders by position, so the parameters must be added in this order:
        ' Numero, then Anno, then Numerazione.
        sSQLit = "SELECT ID FROM Fatture WHERE (Numero=? AND Anno=? AND Numerazione=?)"
        cmdid = New OleDbCommand(sSQLit, objConnection)
        ' CDbl throws if the combo text is not numeric, and that is handled like any other error.
        cmdid.Parameters.AddWithValue("?", CDbl(ComboBox7.Text))
        cmdid.Parameters.AddWithValue("?", CDbl(ComboBox1.Text))
        cmdid.Parameters.AddWithValue("?", ComboBox10.Text)
        drid = cmdid.ExecuteReader()
        drid.Read()
        ' The first matching invoice is taken; with no match the Item call raises.
        IDFATT = CInt(drid.Item(0))
        drid.Close()
        sSQLit = "SELECT Intestazione FROM ClienteFattura WHERE Fattura=" & IDFATT & ""
        cmdF = New OleDbCommand(sSQLit, objConnection)
        drF = cmdF.ExecuteReader()
        drF.Read()
        ' A stored R checks RadioButton1 and any other value checks RadioButton2, but the block
        ' below can override this.
        If drF.Item(0).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        drF.Close()
        ' With TextBox20, TextBox19 and TextBox21 all filled, the stored choice is kept and shown.
        ' With TextBox20 filled but either other empty, the controls are hidden and RadioButton1
        ' is forced. With TextBox20 empty, they are hidden and RadioButton2 is forced.
        If Not TextBox20.Text = "" And Not TextBox19.Text = "" And Not TextBox21.Text = "" Then
            PictureBox3.Visible = True
            Label29.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
        ElseIf Not TextBox20.Text = "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then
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
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
errorhandler:     'gestione errori
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            Dim sFile As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(sFile, System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            ' Readers are closed before the connection so none stays open on the shared connection
            ' after an error.
            If Not drit Is Nothing AndAlso Not drit.IsClosed Then drit.Close()
            If Not drid Is Nothing AndAlso Not drid.IsClosed Then drid.Close()
            If Not drF Is Nothing AndAlso Not drF.IsClosed Then drF.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Else : Exit Sub
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' ComboBox1 supplies the year in riempidaticlienti; while it still shows its placeholder
        ' text, nothing is previewed.
        If ComboBox1.Text = "Selezionare" Then Exit Sub
        ' MaxLength 36 selects PrintDocument2 at 20 grid rows per page. Any other value selects
        ' PrintDocument1, whose page count depends on wrapped description lines.
        If TextBox11.MaxLength = 36 Then
            If DataGridView1.Rows.Count = 0 Then
                NumPagine = 1
                NumeroRighe = 0
            Else
                NumeroRighe = DataGridView1.Rows.Count
                ' This is a ceiling: 20 rows give Int(1.99) = 1 page, and 21 rows give Int(2.04) =
                ' 2.
                NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            End If
            PrintPreviewDialog1 = New PrintPreviewDialog
            PrintPreviewDialog1.Document = PrintDocument2
            ' An empty Principale.TextBox8 leaves the preview on the default printer.
            If Not Principale.TextBox8.Text = "" Then
                PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
            End If
            PrintPreviewDialog1.ShowDialog()
        Else
            ' The counters are zeroed so a repeated preview starts from the first row again.
            STARTC = 0
            ENDC = 0
            RIGHEfatte = 0
            RigaI = 0
            If DataGridView1.Rows.Count = 0 Then
                NumPagine = 1
                NumeroRighe = 0
            Else
                Dim i As Integer
                NumeroRighe = 0
                For i = 0 To DataGridView1.Rows.Count - 1
                    ' Each row counts as one printed line per 35 characters of column 3, plus one:
                    ' 40 characters give Int(1.14) + 1 = 2 lines, and 70 give 3.
                    NumeroRighe = NumeroRighe + (Int(DataGridView1.Rows(i).Cells(3).Value.ToString.Length / 35) + 1)
                Next
                ' Equality means no row wraps, so the full 20 lines fit on a page; any wrapping
                ' drops the allowance to 14.
                If NumeroRighe = DataGridView1.Rows.Count Then
                    RigheAssegnatePerPagina = 20
                Else
                    RigheAssegnatePerPagina = 14
                End If
                ' This is the same ceiling as above: 30 lines at 14 per page give Int(1 + 2.14 -
                ' 0.01) = 3 pages.
                NumPagine = (Int(1 + (NumeroRighe / RigheAssegnatePerPagina - 0.01)))
            End If
            PrintPreviewDialog1 = New PrintPreviewDialog
            PrintPreviewDialog1.Document = PrintDocument1
            If Not Principale.TextBox8.Text = "" Then
                PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
            End If
            PrintPreviewDialog1.ShowDialog()
        End If
    End Sub
End Class
