' Loads records from the Fornitori table of an Access database (Jet OLE DB) into a combo box and
' detail fields, and prepares invoice print previews. riempicomboclienti fills ComboBox1 and the
' CLIENTE array in the same order, so a combo index maps to a record ID. riempidaticlienti depends
' on that mapping, so it must run after the combo is filled and an item is selected. Both use one
' shared connection: each opens it if closed and closes it on exit or on error. Button7_Click
' computes a page count into fields, then opens a preview on one of two print documents.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Partial Public Class InsFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The database path is read from Principale.TextBox5 once, when the form is created, so a
    ''' later change to that text does not affect this connection.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' Holds record IDs in the same order as the ComboBox1 items, so CLIENTE(i) is the ID of item
    ''' i.
    ''' </summary>
    Dim CLIENTE() As Integer
    Dim NumeroRighe As Integer
    ''' <summary>
    ''' These pagination counters are reset to zero in Button7_Click before each line-based preview.
    ''' </summary>
    Dim STARTC, ENDC As Integer
    Dim NumPagine As Integer
    Dim RIGHEfatte As Integer
    Dim RigaI As Integer
    ''' <summary>
    ''' Set in Button7_Click to 20 when every description fits on one line, otherwise to 14.
    ''' </summary>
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
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView

    Private Sub riempicomboclienti()
        On Error GoTo ErrorHandler
        ComboBox1.Items.Clear()
        Dim objCommand1 As OleDbCommand
        Dim objDataReader1 As OleDbDataReader
        Dim Risultato As Integer
        Dim SQLquery As String
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' The count is read first because it sizes CLIENTE and bounds the read loop below.
        SQLquery = "SELECT count(*) FROM Fornitori"
        objCommand1 = New OleDbCommand(SQLquery, objConnection)
        objDataReader1 = objCommand1.ExecuteReader()
        objDataReader1.Read()
        Risultato = objDataReader1(0)
        objDataReader1.Close()
        If Risultato > 0 Then
            SQLquery = "SELECT ID,RagioneSociale,Cognome,Nome FROM Fornitori ORDER BY RagioneSociale, Cognome, Nome"
            Dim objCommand As New OleDbCommand(SQLquery, objConnection)
            Dim objDataReader As OleDbDataReader
            objDataReader = objCommand.ExecuteReader()
            ' ReDim sets the upper bound, so CLIENTE gets Risultato + 1 slots, and only indexes 0
            ' to Risultato - 1 are filled.
            ReDim CLIENTE(Risultato)
            For j As Integer = 0 To Risultato - 1
                objDataReader.Read()
                ' When RagioneSociale is present the entry reads "RagioneSociale (Cognome Nome)".
                ' Otherwise the entry is just Cognome and Nome.
                If Not objDataReader(1).ToString = "" Then
                    ComboBox1.Items.Add(objDataReader(1) & " (" & objDataReader(2) & " " & objDataReader(3) & ")")
                Else
                    ComboBox1.Items.Add(objDataReader(2) & " " & objDataReader(3))
                End If
                ' The ID is stored at the same index as the item just added, which keeps the array
                ' aligned with the combo.
                CLIENTE(j) = objDataReader(0)
            Next
            objDataReader.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
ErrorHandler:
        ' The error path also closes the shared connection. It then shows a message and appends a
        ' dated entry to Error.log in the startup folder.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        My.Computer.FileSystem.WriteAllText(Application.StartupPath & "\Error.log", System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf, True)
        Exit Sub
    End Sub
    Private Sub riempidaticlienti()
        On Error GoTo ErrorHandler
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim SQLquery As String
        Dim objCommand1 As OleDbCommand
        Dim objDataReader1 As OleDbDataReader
        ' SelectedIndex picks the ID. With no selection the index is -1, and the array access
        ' jumps to ErrorHandler.
        SQLquery = "SELECT * FROM Fornitori WHERE ID=" & CLIENTE(ComboBox1.SelectedIndex) & ""
        objCommand1 = New OleDbCommand(SQLquery, objConnection)
        objDataReader1 = objCommand1.ExecuteReader()
        objDataReader1.Read()
        ' Columns are read by position, so these assignments depend on the column order of
        ' Fornitori.
        TextBox20.Text = objDataReader1(1).ToString 'ragione
        TextBox19.Text = objDataReader1(2).ToString 'nome
        TextBox21.Text = objDataReader1(3).ToString 'cognome
        TextBox3.Text = objDataReader1(7).ToString 'indirizzo
        TextBox4.Text = objDataReader1(8).ToString 'citta
        TextBox5.Text = objDataReader1(9).ToString 'provincia
        TextBox7.Text = objDataReader1(10).ToString 'cap
        TextBox18.Text = objDataReader1(11).ToString 'telefono
        TextBox8.Text = objDataReader1(17).ToString 'codicefiscale
        TextBox9.Text = objDataReader1(4).ToString 'partita iva
        TextBox6.Text = CLIENTE(ComboBox1.SelectedIndex)
        TextBox22.Text = objDataReader1(31).ToString 'note
        objDataReader1.Close()
        ' When all three name fields are filled, the choice controls are shown so the user can
        ' choose with the radio buttons.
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

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
ErrorHandler:
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        My.Computer.FileSystem.WriteAllText(Application.StartupPath & "\Error.log", System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf, True)
        Exit Sub
    End Sub
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        numerofattura()
        ' A MaxLength of 36 selects PrintDocument2 with a fixed 20 rows per page. Any other value
        ' uses PrintDocument1 with paging based on printed lines.
        If TextBox11.MaxLength = 36 Then
            'contiamo le pagine da stampare
            If DataGridView1.Rows.Count = 0 Then
                NumPagine = 1
                NumeroRighe = 0
            Else
                NumeroRighe = DataGridView1.Rows.Count
                ' Int(1 + n/20 - 0.01) rounds up. For example, 20 rows gives Int(1.99) = 1 page,
                ' and 21 rows gives Int(2.04) = 2 pages.
                NumPagine = Int(1 + ((DataGridView1.Rows.Count / 20) - 0.01))
            End If
            PrintPreviewDialog1 = New PrintPreviewDialog()
            PrintPreviewDialog1.Document = PrintDocument2
            ' An empty printer name in Principale.TextBox8 leaves the document's default printer
            ' in place.
            If Not Principale.TextBox8.Text = "" Then
                PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
            End If
            PrintPreviewDialog1.ShowDialog()
            ' The dialog is disposed once the modal preview closes, and a new one is created on
            ' each click.
            PrintPreviewDialog1.Dispose()
        Else
            ' The counters are reset so that each preview starts from zero.
            STARTC = 0
            ENDC = 0
            RIGHEfatte = 0
            RigaI = 0
            'contiamo le pagine da stampare
            If DataGridView1.Rows.Count = 0 Then
                NumPagine = 1
                NumeroRighe = 0
            Else
                NumeroRighe = 0
                ' Each description in cell 3 takes one line per full 35 characters, plus one more.
                ' So 34 characters gives 1 line, 35 gives 2, and 70 gives 3.
                For ii = 0 To DataGridView1.Rows.Count - 1
                    'numero di righe dello stampato
                    NumeroRighe = NumeroRighe + (Int(DataGridView1.Rows(ii).Cells(3).Value.ToString.Length / 35) + 1)
                Next
                ' Equal totals mean no description wraps, so 20 lines fit on a page. Any wrap
                ' lowers the limit to 14.
                If NumeroRighe = DataGridView1.Rows.Count Then
                    RigheAssegnatePerPagina = 20
                Else
                    RigheAssegnatePerPagina = 14
                End If
                ' This uses the same round-up. Rows of 10, 70 and 20 characters give 5 lines at 14
                ' per page, so Int(1 + 5/14 - 0.01) = 1 page.
                NumPagine = Int(1 + ((NumeroRighe / RigheAssegnatePerPagina) - 0.01))
            End If
            PrintPreviewDialog1 = New PrintPreviewDialog()
            PrintPreviewDialog1.Document = PrintDocument1

            If Not Principale.TextBox8.Text = "" Then
                PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
            End If
            PrintPreviewDialog1.ShowDialog()
            PrintPreviewDialog1.Dispose()
        End If
    End Sub
End Class
