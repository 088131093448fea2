' Loads customers from an Access database into a combo box and shows the selected customer's
' details and an invoice's heading choice, then previews an invoice for printing.
' riempicomboclienti fills ComboBox8 and the CLIENTE array in step, so it must run before
' riempidaticlienti, which maps ComboBox8.SelectedIndex back to a customer ID. Both methods open
' the shared connection, close it, and fall through into the same logging handler. Button7_Click
' sets the row, page and counter fields, then shows a preview with one of two print documents.
Imports System.Data.OleDb
Imports System.IO
Partial Public Class VisualFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Built once when the form is created, from the database path in Principale.TextBox5. Changing
    ''' that box later does not affect this form's connection.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' Both names are Integer. CLIENTE holds customer IDs whose index matches the item index in
    ''' ComboBox8. NumeroRighe is the row or wrapped-line count set in Button7_Click.
    ''' </summary>
    Dim CLIENTE(), NumeroRighe As Integer
    Private STARTC As Integer
    Private ENDC As Integer
    Dim NumPagine As Integer
    Dim RIGHEfatte As Integer
    ''' <summary>
    ''' RigheAssegnatePerPagina is the lines-per-page divisor chosen in Button7_Click, either 20 or
    ''' 14.
    ''' </summary>
    Dim RigaI, RigheAssegnatePerPagina As Integer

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
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox

    Private Sub riempicomboclienti()
        On Error GoTo Err_Report
        ComboBox8.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sql As String
        Dim objReader2 As OleDbDataReader = Nothing
        sql = "SELECT count(*) FROM Anagrafica"
        Dim objCommand As New OleDbCommand(sql, objConnection)
        Dim objReader As OleDbDataReader = objCommand.ExecuteReader()
        objReader.Read()
        ' The count sizes CLIENTE before any rows are read. If the second query yields fewer rows,
        ' indexing the reader fails and control jumps to Err_Report.
        Dim NumeroClienti As Integer = CInt(objReader(0))
        objReader.Close()
        If NumeroClienti > 0 Then
            ReDim CLIENTE(0 To NumeroClienti - 1)
            sql = "SELECT ID,RagioneSociale,Cognome,Nome FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome"
            Dim objCommand2 As New OleDbCommand(sql, objConnection)
            objReader2 = objCommand2.ExecuteReader()
            For i As Integer = 0 To NumeroClienti - 1
                objReader2.Read()
                ' Item text is the company name followed by "(surname name)" when both are
                ' present. When the company name is empty and a surname exists, it is "surname
                ' name". In every other case it is the company name alone, which may be empty.
                If objReader2(1).ToString <> "" And objReader2(2).ToString <> "" Then
                    ComboBox8.Items.Add(objReader2(1).ToString & " (" & objReader2(2).ToString & " " & objReader2(3).ToString & ")")
                ElseIf objReader2(1).ToString = "" And objReader2(2).ToString <> "" Then
                    ComboBox8.Items.Add(objReader2(2).ToString & " " & objReader2(3).ToString)
                Else
                    ComboBox8.Items.Add(objReader2(1).ToString)
                End If
                ' The ID is stored at the same index as the item just added, which keeps CLIENTE
                ' aligned with ComboBox8.
                CLIENTE(i) = CInt(objReader2(0))
            Next i
            objReader2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' Normal completion also falls through to this label, so cleanup runs on both paths. The message
' and log entry appear only when Err.Number is nonzero.
Err_Report:
        If objReader2 IsNot Nothing Then objReader2.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.", 0)
            ' Appends one line to Error.log in the program folder with day/month/year,
            ' hour:minute, the error number, Err.Erl and the description.
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    Private Sub riempidaticlienti()
        On Error GoTo Err_Report
        Dim sql As String
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim objCommand, objCommand2, objCommand3 As OleDbCommand
        Dim objReader, objReader2, objReader3 As OleDbDataReader
        Dim UserLine As Integer
        'Cliente Schedoni
        sql = "SELECT * FROM Anagrafica WHERE ID=?"
        objCommand = New OleDbCommand(sql, objConnection)
        ' With no selection, SelectedIndex is -1, so the CLIENTE lookup throws and the handler
        ' reports it.
        objCommand.Parameters.AddWithValue("?", CLIENTE(ComboBox8.SelectedIndex))
        objReader = objCommand.ExecuteReader
        objReader.Read()
        ' SELECT * is read by column position, so these assignments depend on the column order of
        ' Anagrafica.
        TextBox20.Text = objReader(1).ToString
        TextBox19.Text = objReader(2).ToString
        TextBox21.Text = objReader(3).ToString
        TextBox5.Text = objReader(7).ToString
        TextBox4.Text = objReader(8).ToString
        TextBox3.Text = objReader(9).ToString
        TextBox7.Text = objReader(10).ToString
        TextBox18.Text = objReader(11).ToString
        TextBox8.Text = objReader(17).ToString
        TextBox9.Text = objReader(4).ToString
        TextBox6.Text = CLIENTE(ComboBox8.SelectedIndex)
        TextBox22.Text = objReader(31).ToString
        objReader.Close()
        'Cliente Fattura
        sql = "SELECT ID FROM Fatture WHERE (Numero=? AND Anno=? AND Numerazione=?)"
        objCommand2 = New OleDbCommand(sql, objConnection)
        objCommand2.Parameters.AddWithValue("?", ComboBox7.Text)
        objCommand2.Parameters.AddWithValue("?", ComboBox1.Text)
        objCommand2.Parameters.AddWithValue("?", ComboBox11.Text)
        objReader2 = objCommand2.ExecuteReader
        objReader2.Read()
        ' UserLine receives the invoice's ID. If no invoice matches, Read returns False, this
        ' access fails and the handler runs.
        UserLine = objReader2(0)
        objReader2.Close()
        sql = "SELECT Intestazione FROM ClienteFattura WHERE Fattura=?"
        objCommand3 = New OleDbCommand(sql, objConnection)
        objCommand3.Parameters.AddWithValue("?", UserLine)
        objReader3 = objCommand3.ExecuteReader
        objReader3.Read()
        ' A heading value of "R" selects RadioButton1. Any other value, including an empty one,
        ' selects RadioButton2.
        If objReader3(0).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        objReader3.Close()


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Err_Report:
        If objReader2 IsNot Nothing Then objReader2.Close()
        If objReader3 IsNot Nothing Then objReader3.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.", 0)
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If ComboBox1.Text <> "Selezionare" Then
            ' A MaxLength of 36 sends the preview to PrintDocument2 with a fixed 20 rows per page.
            ' Any other value uses PrintDocument1 with line wrapping.
            If TextBox11.MaxLength = 36 Then
                If DataGridView1.Rows.Count = 0 Then
                    NumPagine = 1
                    NumeroRighe = 0
                Else
                    NumeroRighe = DataGridView1.Rows.Count
                    ' Subtracting 0.01 before truncating rounds up to whole pages. 20 rows gives
                    ' Int(1.99) = 1, 21 rows gives Int(2.04) = 2, and 40 rows gives Int(2.99) = 2.
                    NumPagine = Int(1 + ((DataGridView1.Rows.Count / 20) - 0.01))
                End If
                PrintPreviewDialog1 = New PrintPreviewDialog
                PrintPreviewDialog1.Document = PrintDocument2
                ' An empty setting leaves the document's current printer unchanged.
                If Principale.TextBox8.Text <> "" Then
                    PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
                End If
                PrintPreviewDialog1.ShowDialog()
            Else
                ' These counters are reset on every click of this branch, so each preview starts
                ' from the first row.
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
                        ' Each row takes Int(length / 35) + 1 lines for its fourth-cell text. A
                        ' length of 34 gives 1 line, 35 gives 2, and 70 gives 3.
                        NumeroRighe = NumeroRighe + (Int(DataGridView1.Rows(i).Cells(3).Value.ToString.Length / 35) + 1)
                    Next i
                    ' Equality means no row wraps, so 20 rows fit per page. If any row wraps, 14
                    ' lines per page are used.
                    If NumeroRighe = DataGridView1.Rows.Count Then
                        RigheAssegnatePerPagina = 20
                    Else
                        RigheAssegnatePerPagina = 14
                    End If
                    ' For example, 15 wrapped lines at 14 per page gives Int(1 + 1.0714 - 0.01) =
                    ' Int(2.06) = 2 pages.
                    NumPagine = Int(1 + ((NumeroRighe / RigheAssegnatePerPagina) - 0.01))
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
