' Lets the user pick a supplier from the Fornitori table, shows that record's details in text
' boxes and sets the header radio buttons from the invoice's stored choice, then opens a print
' preview of the invoice. riempicomboclienti fills ComboBox8 and the parallel CLIENTE array of
' IDs, and riempidaticlienti relies on that array to turn the selected combo index back into a
' record ID, so it must run afterwards. Button7_Click sets the shared row and page counters and
' picks one of two print documents, depending on which product formatting TextBox11.MaxLength
' signals. Each database routine opens objConnection only if it is closed and closes it again
' before returning.
Partial Public Class VisualFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Record IDs of the Fornitori rows, stored in the same order as the ComboBox8 items, so a
    ''' combo index maps straight to an ID.
    ''' </summary>
    Dim CLIENTE() As Integer
    ''' <summary>
    ''' Counters for invoice printing, set by Button7_Click just before the preview is shown;
    ''' NumPagine and NumeroRighe are set on both formatting paths, while the others are reset or
    ''' set only on the older formatting path.
    ''' </summary>
    Dim NumeroRighe As Integer
    Dim STARTC As Integer
    Dim ENDC As Integer
    Dim NumPagine As Integer
    Dim RIGHEfatte As Integer
    Dim RigaI As Integer
    Dim RigheAssegnatePerPagina As Integer

    ''' <summary>
    ''' PrintDocument2 is previewed for the newer product formatting and PrintDocument1 for the
    ''' older, wrapped-description formatting.
    ''' </summary>
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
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
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox

    Private Sub riempicomboclienti()
        ' Any runtime error jumps to Error_Handler, which shows a message and appends a line to
        ' Error.log in the application's startup folder.
        On Error GoTo Error_Handler

        ComboBox8.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim SQLstring As String
        Dim oleDbCommand1, oleDbCommand2 As OleDb.OleDbCommand
        Dim oleDbDataReader1, oleDbDataReader2 As OleDb.OleDbDataReader
        Dim counter As Integer

        ' The row count is read first because it sizes CLIENTE and bounds the loop that reads the
        ' list.
        SQLstring = "SELECT count(*) FROM Fornitori"
        oleDbCommand1 = New OleDb.OleDbCommand(SQLstring, objConnection)
        oleDbDataReader1 = oleDbCommand1.ExecuteReader
        oleDbDataReader1.Read()
        counter = CInt(oleDbDataReader1(0))
        oleDbDataReader1.Close()
        If counter > 0 Then
            SQLstring = "SELECT ID,RagioneSociale,Cognome,Nome " & _
                        "FROM Fornitori ORDER BY RagioneSociale, Cognome, Nome"
            oleDbCommand2 = New OleDb.OleDbCommand(SQLstring, objConnection)
            oleDbDataReader2 = oleDbCommand2.ExecuteReader
            ReDim CLIENTE(counter)
            ' The loop reads exactly counter rows, so CLIENTE and ComboBox8 stay the same length
            ' as the count just taken.
            For i = 0 To counter - 1
                oleDbDataReader2.Read()
                ' Example: RagioneSociale "Alfa", Cognome "Rossi", Nome "Mario" gives "Alfa (Rossi
                ' Mario)"; with an empty RagioneSociale it gives "Rossi Mario"; with an empty
                ' Cognome only RagioneSociale is shown.
                If oleDbDataReader2(1).ToString <> "" And oleDbDataReader2(2).ToString <> "" Then
                    ComboBox8.Items.Add(oleDbDataReader2(1).ToString & " (" & oleDbDataReader2(2).ToString & " " & oleDbDataReader2(3).ToString & ")") ' Text
                ElseIf oleDbDataReader2(1).ToString = "" And oleDbDataReader2(2).ToString <> "" Then
                    ComboBox8.Items.Add(oleDbDataReader2(2).ToString & " " & oleDbDataReader2(3).ToString) ' Text
                Else
                    ComboBox8.Items.Add(oleDbDataReader2(1).ToString) ' Text
                End If
                ' CLIENTE is indexed like ComboBox8.Items, since each row adds exactly one item.
                CLIENTE(i) = CInt(oleDbDataReader2(0))
            Next
            oleDbDataReader2.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Exit Sub
Error_Handler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    Private Sub riempidaticlienti()
        On Error GoTo Error_Handler
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim SQLstring As String
        Dim oleDbCommand1, oleDbCommand2, oleDbCommand3 As OleDb.OleDbCommand
        Dim oleDbDataReader1, oleDbDataReader2, oleDbDataReader3 As OleDb.OleDbDataReader
        Dim ufat As Integer

        ' SelectedIndex is used as a CLIENTE index, so riempicomboclienti must have filled the
        ' array; with no selection the index is -1 and the error handler runs.
        SQLstring = "SELECT * FROM Fornitori WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""
        oleDbCommand1 = New OleDb.OleDbCommand(SQLstring, objConnection)
        oleDbDataReader1 = oleDbCommand1.ExecuteReader
        oleDbDataReader1.Read()

        ' Columns are read by position, so these ordinals depend on the column order of the
        ' Fornitori table.
        TextBox20.Text = oleDbDataReader1(1).ToString  'ragsoc
        TextBox19.Text = oleDbDataReader1(2).ToString  'cognome
        TextBox21.Text = oleDbDataReader1(3).ToString  'nome
        TextBox5.Text = oleDbDataReader1(7).ToString  'indirizzo
        TextBox4.Text = oleDbDataReader1(8).ToString  'cap
        TextBox3.Text = oleDbDataReader1(9).ToString  'citta
        TextBox7.Text = oleDbDataReader1(10).ToString 'prov
        TextBox18.Text = oleDbDataReader1(11).ToString 'naz
        TextBox8.Text = oleDbDataReader1(17).ToString 'codfisc
        TextBox9.Text = oleDbDataReader1(4).ToString 'pariva
        TextBox6.Text = CStr(CLIENTE(ComboBox8.SelectedIndex)) 'ID cliente
        TextBox22.Text = oleDbDataReader1(31).ToString 'mail

        oleDbDataReader1.Close()

        ' OleDb parameters are positional, so the two AddWithValue calls must stay in the order
        ' Numero (ComboBox7) then Anno (ComboBox1).
        SQLstring = "SELECT ID FROM FattureR WHERE (Numero=? AND Anno=? AND Numerazione='')"
        oleDbCommand2 = New OleDb.OleDbCommand(SQLstring, objConnection)
        oleDbCommand2.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
        oleDbCommand2.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        oleDbDataReader2 = oleDbCommand2.ExecuteReader
        oleDbDataReader2.Read()
        ' If no invoice matches, Read returns False and reading the value raises an error that
        ' sends control to the handler.
        ufat = CInt(oleDbDataReader2(0))
        oleDbDataReader2.Close()

        SQLstring = "SELECT Intestazione FROM ClienteFatturaR WHERE Fattura=" & ufat & ""
        oleDbCommand3 = New OleDb.OleDbCommand(SQLstring, objConnection)
        oleDbDataReader3 = oleDbCommand3.ExecuteReader
        oleDbDataReader3.Read()
        ' An Intestazione of "R" checks RadioButton1; any other value, including empty, checks
        ' RadioButton2.
        If oleDbDataReader3(0).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        oleDbDataReader3.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Exit Sub

Error_Handler:
        ' The handler closes whichever readers are still open and then the connection, so a
        ' failure partway leaves no open reader.
        If oleDbDataReader1 IsNot Nothing AndAlso Not oleDbDataReader1.IsClosed Then oleDbDataReader1.Close()
        If oleDbDataReader2 IsNot Nothing AndAlso Not oleDbDataReader2.IsClosed Then oleDbDataReader2.Close()
        If oleDbDataReader3 IsNot Nothing AndAlso Not oleDbDataReader3.IsClosed Then oleDbDataReader3.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' Nothing is printed while the year combo still shows its placeholder text.
        If ComboBox1.Text <> "Selezionare" Then
            ' A MaxLength of 36 selects the newer layout, where every grid row takes one printed
            ' line.
            If TextBox11.MaxLength = 36 Then 'Quando TextBox11.MaxLength = 36 applico la nuova formattazione dei prodotti
                If DataGridView1.Rows.Count = 0 Then
                    NumPagine = 1 'indica il numero di pagine
                    NumeroRighe = 0 'indica il numero di righe della fattura
                Else
                    NumeroRighe = DataGridView1.Rows.Count 'indica il numero di righe della fattura
                    ' Twenty rows fit on a page; the -0.01 keeps exact multiples from adding a
                    ' page: 20 rows gives Int(1.99) = 1, 21 rows gives Int(2.04) = 2.
                    NumPagine = CInt(Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))) 'indica il numero di pagine
                End If
                PrintPreviewDialog1 = New PrintPreviewDialog
                PrintPreviewDialog1.Document = PrintDocument2 'fills the dialogs document with events
                ' A printer name entered on the Principale form overrides the default printer;
                ' when it is empty the default is kept.
                If My.Forms.Principale.TextBox8.Text <> "" Then
                    PrintPreviewDialog1.Document.PrinterSettings.PrinterName = My.Forms.Principale.TextBox8.Text
                End If
                PrintPreviewDialog1.ShowDialog() 'show dialog
                ' ShowDialog is modal, so the dialog is disposed only after the user closes the
                ' preview.
                PrintPreviewDialog1.Dispose()
            Else 'Quando TextBox11.MaxLength = 125(o maggiore di 36) applico la vecchia formattazione dei prodotti
                ' These counters are reset so each preview starts from the first row.
                STARTC = 0
                ENDC = 0
                RIGHEfatte = 0
                RigaI = 0

                If DataGridView1.Rows.Count = 0 Then
                    NumPagine = 1 'indica il numero di pagine
                    NumeroRighe = 0 'indica il numero di righe della fattura
                Else
                    NumeroRighe = 0 'indica il numero di righe della fattura
                    For i = 0 To DataGridView1.Rows.Count - 1
                        ' Each description (column 3) counts as Int(length / 35) + 1 printed
                        ' lines: 34 characters gives 1, 70 characters gives Int(2) + 1 = 3.
                        NumeroRighe = CInt(NumeroRighe + (Int(DataGridView1.Rows.Item(i).Cells(3).Value.ToString.Length / 35) + 1))
                    Next
                    ' When every description fits on one line, 20 rows fit on a page; if any
                    ' wraps, only 14 printed lines are allowed per page.
                    If NumeroRighe = DataGridView1.Rows.Count Then
                        RigheAssegnatePerPagina = 20

                    Else
                        RigheAssegnatePerPagina = 14
                    End If
                    ' Example: 15 printed lines at 14 per page gives Int(1 + 1.071 - 0.01) =
                    ' Int(2.061) = 2 pages.
                    NumPagine = CInt(Int(1 + (NumeroRighe / RigheAssegnatePerPagina - 0.01))) 'indica il numero di pagine
                End If
                PrintPreviewDialog1 = New PrintPreviewDialog
                PrintPreviewDialog1.Document = PrintDocument1 'fills the dialogs document with events
                If My.Forms.Principale.TextBox8.Text <> "" Then
                    PrintPreviewDialog1.Document.PrinterSettings.PrinterName = My.Forms.Principale.TextBox8.Text
                End If
                PrintPreviewDialog1.ShowDialog() 'show dialog
                PrintPreviewDialog1.Dispose()
            End If
        End If


    End Sub
End Class
