' Loads the client list from the Anagrafica table into ComboBox8 and keeps a parallel array of
' client IDs so that a combo position maps back to a record. When a client is chosen, its details
' fill the form's text boxes. The invoice is then looked up by number, year and numbering, and its
' stored heading type sets the radio buttons. Each database method opens the shared connection,
' closes it on success, and on failure closes any open readers, shows a message and appends to
' Error.log. The print button works out line and page counts and opens a preview of one of two
' print documents.
Imports System.Data.OleDb
Imports System.ComponentModel
Imports Microsoft.Office.Interop
Imports System.IO

Partial Public Class ModFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The connection string is built once, when the form is created, from the path in
    ''' Principale.TextBox5, so later edits to that box do not affect this form.
    ''' </summary>
    Dim objConnection As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' Holds client IDs in the same order as the items in ComboBox8, so CLIENTE(k) is the ID of
    ''' combo item k.
    ''' </summary>
    Dim CLIENTE() As Integer
    ''' <summary>
    ''' Set to False when the invoice heading is "R" and to True otherwise.
    ''' </summary>
    Dim CLIENTE_DitaIndividuale As Boolean
    Dim NumeroRighe As Integer
    Dim STARTC As Integer
    Dim ENDC As Integer
    Dim NumPagine As Integer
    Dim RIGHEfatte As Integer
    Dim RigaI As Integer
    Dim RigheAssegnatePerPagina As Integer

    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Rebuilds ComboBox8 and CLIENTE together, so their indexes stay aligned.
    ''' </summary>
    Private Sub riempicomboclienti()
        ' Any error jumps to Err_FormLoad, which closes the reader and the connection.
        On Error GoTo Err_FormLoad

        ComboBox8.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim objCommand As System.Data.OleDb.OleDbCommand
        Dim objDataReader As System.Data.OleDb.OleDbDataReader
        Dim sql As String
        Dim NumeroArticoli As Integer
        Dim i As Integer
        ' The count sizes CLIENTE before the rows are read, and it also bounds the read loop.
        sql = "SELECT count(*) FROM Anagrafica"
        objCommand = New System.Data.OleDb.OleDbCommand(sql, objConnection)
        objDataReader = objCommand.ExecuteReader()
        objDataReader.Read()
        NumeroArticoli = objDataReader.Item(0)
        objDataReader.Close()
        ' With zero clients, CLIENTE is not redimensioned and the combo stays empty.
        If NumeroArticoli > 0 Then
            ReDim CLIENTE(0 To NumeroArticoli - 1)
            sql = "SELECT ID,RagioneSociale,Cognome,Nome FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome"
            objCommand = New System.Data.OleDb.OleDbCommand(sql, objConnection)
            objDataReader = objCommand.ExecuteReader()
            For i = 0 To NumeroArticoli - 1
                objDataReader.Read()
                ' The label has three forms. With both a company name and a surname it is "Company
                ' (Surname Name)". With only a surname it is "Surname Name". In every other case
                ' it is the company name alone.
                If objDataReader.Item(1).ToString <> "" And objDataReader.Item(2).ToString <> "" Then
                    ComboBox8.Items.Add(objDataReader.Item(1).ToString & " (" & objDataReader.Item(2).ToString & " " & objDataReader.Item(3).ToString & ")")
                Else
                    If objDataReader.Item(1).ToString = "" And objDataReader.Item(2).ToString <> "" Then
                        ComboBox8.Items.Add(objDataReader.Item(2).ToString & " " & objDataReader.Item(3).ToString)
                    Else
                        ComboBox8.Items.Add(objDataReader.Item(1).ToString)
                    End If
                End If
                ' Stored at the same index i as the combo item added just above.
                CLIENTE(i) = objDataReader.Item(0)
            Next i
            objDataReader.Close()
        End If
        ' On success the code falls through to Err_FormLoad with Err.Number 0, so the handler does
        ' nothing and the method exits.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
Err_FormLoad:
        ' The log line records the day/month/year, the hour:minute, the error number, Err.Erl and
        ' the description.
        If Err.Number <> 0 Then
            If objDataReader IsNot Nothing AndAlso Not objDataReader.IsClosed Then objDataReader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " & Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & _
                         Date.Now.Month.ToString & "/" & _
                         Date.Now.Year.ToString & " Ora:" & _
                         Date.Now.Hour & ":" & _
                         Date.Now.Minute & " - Error Number: " & _
                         Err.Number & " Line:" & _
                         Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & _
                         Err.Description & vbCrLf)
        Else
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' Needs a selected client in ComboBox8 and numeric text in ComboBox7 and ComboBox1. A selected
    ''' index of -1, a non-numeric CInt or a missing invoice row raises an error that goes to the
    ''' handler.
    ''' </summary>
    Private Sub riempidaticlienti()
        On Error GoTo Err_FormLoad
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim objCommand, objCommand2, objCommand3 As System.Data.OleDb.OleDbCommand
        Dim objDataReader, objDataReader2, objDataReader3 As System.Data.OleDb.OleDbDataReader
        Dim sql As String
        Dim IDFattura As Integer
        ' Reads columns by position, so the mapping of ordinals to text boxes depends on the
        ' column order of Anagrafica.
        sql = "SELECT * FROM Anagrafica WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""
        objCommand = New System.Data.OleDb.OleDbCommand(sql, objConnection)
        objDataReader = objCommand.ExecuteReader()
        objDataReader.Read()
        TextBox20.Text = objDataReader.Item(1).ToString
        TextBox19.Text = objDataReader.Item(2).ToString
        TextBox21.Text = objDataReader.Item(3).ToString
        TextBox3.Text = objDataReader.Item(7).ToString
        TextBox4.Text = objDataReader.Item(8).ToString
        TextBox5.Text = objDataReader.Item(9).ToString
        TextBox7.Text = objDataReader.Item(10).ToString
        TextBox18.Text = objDataReader.Item(11).ToString
        TextBox8.Text = objDataReader.Item(17).ToString
        TextBox9.Text = objDataReader.Item(4).ToString
        TextBox6.Text = CLIENTE(ComboBox8.SelectedIndex)
        TextBox22.Text = objDataReader.Item(31).ToString
        objDataReader.Close()
        ' OleDb matches ? placeholders by position, so the three AddWithValue calls must stay in
        ' the order Numero, Anno, Numerazione.
        sql = "SELECT ID FROM Fatture WHERE (Numero=? AND Anno=? AND Numerazione=?)"
        objCommand2 = New System.Data.OleDb.OleDbCommand(sql, objConnection)
        objCommand2.Parameters.AddWithValue("Numero", CInt(ComboBox7.Text))
        objCommand2.Parameters.AddWithValue("Anno", CInt(ComboBox1.Text))
        objCommand2.Parameters.AddWithValue("Numerazione", ComboBox10.Text)
        objDataReader2 = objCommand2.ExecuteReader()
        objDataReader2.Read()
        ' If no invoice matches, Read returns False and reading Item(0) raises an error, which
        ' jumps to the handler.
        IDFattura = objDataReader2.Item(0)
        objDataReader2.Close()
        sql = "SELECT Intestazione FROM ClienteFattura WHERE Fattura=" & IDFattura & ""
        objCommand3 = New System.Data.OleDb.OleDbCommand(sql, objConnection)
        objDataReader3 = objCommand3.ExecuteReader()
        objDataReader3.Read()
        ' A heading of "R" selects RadioButton1, and any other value selects RadioButton2.
        If objDataReader3.Item(0).ToString = "R" Then
            RadioButton1.Checked = True : CLIENTE_DitaIndividuale = False
        Else
            RadioButton2.Checked = True : CLIENTE_DitaIndividuale = True
        End If
        objDataReader3.Close()
        ' The heading choice is shown only when TextBox20, TextBox19 and TextBox21 are all filled.
        ' If TextBox20 is filled but one of the other two is empty, the choice is hidden and
        ' RadioButton1 is forced. If TextBox20 is empty, RadioButton2 is forced. These forced
        ' settings override the value just read from ClienteFattura.
        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then
            'MODIFICA 20120210
            PictureBox3.Visible = True
            Label29.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
            'FINE MODIFICA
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
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
Err_FormLoad:
        If Err.Number <> 0 Then
            If objDataReader IsNot Nothing AndAlso Not objDataReader.IsClosed Then objDataReader.Close()
            If objDataReader2 IsNot Nothing AndAlso Not objDataReader2.IsClosed Then objDataReader2.Close()
            If objDataReader3 IsNot Nothing AndAlso Not objDataReader3.IsClosed Then objDataReader3.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " & Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & _
                         Date.Now.Month.ToString & "/" & _
                         Date.Now.Year.ToString & " Ora:" & _
                         Date.Now.Hour & ":" & _
                         Date.Now.Minute & " - Error Number: " & _
                         Err.Number & " Line:" & _
                         Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & _
                         Err.Description & vbCrLf)
        Else
        End If
        Exit Sub
    End Sub
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click 'Stampa
        ' Nothing is printed while ComboBox1 still shows "Selezionare".
        If ComboBox1.Text <> "Selezionare" Then
            ' A MaxLength of 36 selects PrintDocument2 with a fixed 20 rows per page. Any other
            ' value selects PrintDocument1 with a line count that depends on the text length.
            If TextBox11.MaxLength = 36 Then
                If DataGridView1.Rows.Count = 0 Then
                    NumPagine = 1
                    NumeroRighe = 0
                Else
                    NumeroRighe = DataGridView1.Rows.Count
                    ' Subtracting 0.01 before Int keeps exact multiples of 20 on one page. For
                    ' example, 20 rows give 1 + Int(0.99) = 1 page, and 21 rows give 1 + Int(1.04)
                    ' = 2 pages.
                    NumPagine = 1 + Int(DataGridView1.Rows.Count / 20 - 0.01)
                End If
                PrintPreviewDialog1 = New PrintPreviewDialog
                PrintPreviewDialog1.Document = PrintDocument2
                ' A printer name from Principale.TextBox8 replaces the default printer only when
                ' it is not empty.
                If Principale.TextBox8.Text <> "" Then
                    PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
                End If
                PrintPreviewDialog1.ShowDialog()
            Else
                ' These counters are reset to zero on every print request in this branch.
                STARTC = 0 : ENDC = 0
                RIGHEfatte = 0 : RigaI = 0
                If DataGridView1.Rows.Count = 0 Then
                    NumPagine = 1
                    NumeroRighe = 0
                Else
                    NumeroRighe = 0
                    For i As Integer = 0 To DataGridView1.Rows.Count - 1
                        ' Each row takes Int(length/35) + 1 lines, based on the text in column 3.
                        ' A 34-character text takes 1 line, and a 70-character text takes Int(2) +
                        ' 1 = 3 lines.
                        NumeroRighe = NumeroRighe + (Int(DataGridView1.Rows(i).Cells(3).Value.ToString.Length / 35) + 1)
                    Next i
                    ' Every row adds at least one line, so the total equals the row count only
                    ' when every text is shorter than 35 characters. In that case 20 lines fit on
                    ' a page, and otherwise 14 do.
                    If NumeroRighe = DataGridView1.Rows.Count Then
                        RigheAssegnatePerPagina = 20
                    Else
                        RigheAssegnatePerPagina = 14
                    End If
                    ' For example, 30 lines at 14 per page give 1 + Int(2.1329) = 3 pages.
                    NumPagine = 1 + Int(NumeroRighe / RigheAssegnatePerPagina - 0.01)
                End If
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
