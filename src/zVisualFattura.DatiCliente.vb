' Partial form class that fills a customer dropdown from the Anagrafica table, loads the chosen
' customer and the current invoice's heading type into the form, and sets up page counts before
' showing a print preview. riempicomboclienti must run before riempidaticlienti, because ComboBox8
' positions are mapped to customer IDs only through the CLIENTE array it fills. Both data methods
' open the shared objConnection when it is closed and close it again when done. On any error they
' show a message and append one entry to Error.log in the application folder. Button7_Click picks
' one of two print documents and resets the print counters those documents rely on.
Partial Public Class zVisualFattura
    Inherits System.Windows.Forms.Form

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
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Holds Anagrafica IDs in the same order as ComboBox8 items, so
    ''' CLIENTE(ComboBox8.SelectedIndex) is the ID of the selected customer.
    ''' </summary>
    Private CLIENTE() As Integer
    Private NumeroRighe As Integer
    '------------------Print-------------------
    Private STARTC As Integer
    Private ENDC As Integer
    Private NumPagine As Integer
    Private RIGHEfatte As Integer
    Private RigaI As Integer
    ''' <summary>
    ''' Set to 20 when every description fits on one printed line, otherwise 14; it is used as the
    ''' lines-per-page divisor for the page count.
    ''' </summary>
    Private RigheAssegnatePerPagina As Integer

    Private Sub riempicomboclienti()
        On Error GoTo Errore
        ComboBox8.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim varSQL As String
        ' Counts the rows first so CLIENTE can be sized to match before the items are added.
        varSQL = "SELECT count(*) FROM Anagrafica"
        Dim objCommand As MySql.Data.MySqlClient.MySqlCommand
        objCommand = New MySql.Data.MySqlClient.MySqlCommand(varSQL, objConnection)
        Dim objDataReader As MySql.Data.MySqlClient.MySqlDataReader
        objDataReader = objCommand.ExecuteReader
        objDataReader.Read()
        Dim Totale As Integer
        Totale = objDataReader.Item(0)
        objDataReader.Close()
        If Totale > 0 Then
            ' ReDim without Preserve drops any IDs from an earlier fill, which matches the cleared
            ' combo.
            ReDim CLIENTE(0 To Totale - 1)
            varSQL = "SELECT ID,RagioneSociale,Cognome,Nome FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome"
            objCommand = New MySql.Data.MySqlClient.MySqlCommand(varSQL, objConnection)
            objDataReader = objCommand.ExecuteReader
            Dim I As Integer
            For I = 0 To Totale - 1
                objDataReader.Read()
                ' Picks the label: company plus surname and name in parentheses when both exist,
                ' e.g. "Rossi Srl (Rossi Mario)"; surname and name alone when the company is
                ' empty; otherwise just the company.
                If Not objDataReader.Item(1).ToString = "" And Not objDataReader.Item(2).ToString = "" Then
                    ComboBox8.Items.Add(objDataReader.Item(1).ToString & " (" & objDataReader.Item(2).ToString & " " & objDataReader.Item(3).ToString & ")")
                ElseIf objDataReader.Item(1).ToString = "" And Not objDataReader.Item(2).ToString = "" Then
                    ComboBox8.Items.Add(objDataReader.Item(2).ToString & " " & objDataReader.Item(3).ToString)
                Else
                    ComboBox8.Items.Add(objDataReader.Item(1).ToString)
                End If
                ' Stores the ID at the same index as the item just added, keeping the combo and
                ' the array aligned.
                CLIENTE(I) = objDataReader.Item(0)
            Next I
            objDataReader.Close()
        End If
        ' On success the code falls through into Errore, where Err.Number is 0, so nothing is
        ' reported.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Errore:
        ' A nonzero error number converts to True and triggers the report.
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString() & vbNewLine &
            "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString() & "/" & Date.Now.Month.ToString() & "/" & Date.Now.Year.ToString() & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else

        End If
    End Sub

    Private Sub riempidaticlienti()
        On Error GoTo Errore
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim varSQL As String
        ' If no customer is selected, SelectedIndex is -1 and indexing CLIENTE raises an error
        ' that jumps to Errore.
        varSQL = "SELECT * FROM Anagrafica WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""
        Dim objCommand As MySql.Data.MySqlClient.MySqlCommand
        objCommand = New MySql.Data.MySqlClient.MySqlCommand(varSQL, objConnection)
        Dim objDataReader As MySql.Data.MySqlClient.MySqlDataReader
        objDataReader = objCommand.ExecuteReader

        objDataReader.Read()
        ' Fields are read by column position, so a change to the Anagrafica column order would put
        ' values into the wrong boxes.
        TextBox20.Text = objDataReader.Item(1).ToString
        TextBox19.Text = objDataReader.Item(2).ToString
        TextBox21.Text = objDataReader.Item(3).ToString
        TextBox5.Text = objDataReader.Item(7).ToString
        TextBox4.Text = objDataReader.Item(8).ToString
        TextBox3.Text = objDataReader.Item(9).ToString
        TextBox7.Text = objDataReader.Item(10).ToString
        TextBox18.Text = objDataReader.Item(11).ToString
        TextBox8.Text = objDataReader.Item(17).ToString
        TextBox9.Text = objDataReader.Item(4).ToString
        ' Shows the customer ID itself rather than a column from the query.
        TextBox6.Text = CLIENTE(ComboBox8.SelectedIndex)
        TextBox22.Text = objDataReader.Item(31).ToString

        objDataReader.Close()

        Dim IdFattura As Integer
        ' Finds the invoice by number, year and numbering series from the form's combos, passed as
        ' parameters.
        varSQL = "SELECT ID FROM Fatture WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione=@Numerazione)"
        objCommand = New MySql.Data.MySqlClient.MySqlCommand(varSQL, objConnection)
        objCommand.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objCommand.Parameters.AddWithValue("@Numerazione", ComboBox11.Text)
        objDataReader = objCommand.ExecuteReader
        objDataReader.Read()
        ' If no invoice matches, Read returns False and reading Item(0) raises an error, which
        ' goes to Errore.
        IdFattura = objDataReader.Item(0)
        objDataReader.Close()

        varSQL = "SELECT Intestazione FROM ClienteFattura WHERE Fattura=" & IdFattura & ""
        Dim objCommand2 As MySql.Data.MySqlClient.MySqlCommand
        objCommand2 = New MySql.Data.MySqlClient.MySqlCommand(varSQL, objConnection)
        Dim objDataReader2 As MySql.Data.MySqlClient.MySqlDataReader
        objDataReader2 = objCommand2.ExecuteReader
        objDataReader2.Read()
        ' Only "R" selects RadioButton1; any other stored value selects RadioButton2.
        If objDataReader2.Item(0).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        objDataReader2.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Errore:
        If Err.Number Then
            ' Closes the connection here because an error can skip the normal close above.
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString() & vbNewLine &
            "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString() & "/" & Date.Now.Month.ToString() & "/" & Date.Now.Year.ToString() & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Does nothing while ComboBox1 still shows "Selezionare". A TextBox11 MaxLength of 36 selects
    ''' PrintDocument2 with a fixed 20 rows per page; any other value selects PrintDocument1 with
    ''' line-based counting.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        If Not ComboBox1.Text = "Selezionare" Then
            If TextBox11.MaxLength = 36 Then
                If DataGridView1.Rows.Count = 0 Then
                    NumPagine = 1
                    NumeroRighe = 0
                Else
                    NumeroRighe = DataGridView1.Rows.Count
                    ' Subtracting 0.01 keeps exact multiples from adding a page: 40 rows gives
                    ' Int(2.99) = 2 pages, while 45 rows gives Int(3.24) = 3.
                    NumPagine = Int(1 + ((DataGridView1.Rows.Count / 20) - 0.01))
                End If

                PrintPreviewDialog1 = New PrintPreviewDialog()
                PrintPreviewDialog1.Document = PrintDocument2
                ' Uses the printer named on the Principale form when one is given; otherwise the
                ' default printer is kept.
                If Not My.Forms.Principale.TextBox8.Text = "" Then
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
                    For I As Integer = 0 To DataGridView1.Rows.Count - 1
                        ' Each row needs Int(length / 35) + 1 printed lines. A description of 80
                        ' characters gives Int(2.28) + 1 = 3 lines.
                        NumeroRighe = NumeroRighe + ((Int(DataGridView1.Rows.Item(I).Cells(3).Value.ToString.Length / 35)) + 1)
                    Next
                    ' A total equal to the row count means no description wrapped.
                    If NumeroRighe = DataGridView1.Rows.Count Then
                        RigheAssegnatePerPagina = 20
                    Else
                        RigheAssegnatePerPagina = 14
                    End If
                    ' For example, 30 lines at 14 per page gives Int(1 + 2.14 - 0.01) = 3 pages.
                    NumPagine = Int(1 + ((NumeroRighe / RigheAssegnatePerPagina) - 0.01))
                End If

                PrintPreviewDialog1 = New PrintPreviewDialog()
                PrintPreviewDialog1.Document = PrintDocument1

                If Not My.Forms.Principale.TextBox8.Text = "" Then
                    PrintPreviewDialog1.Document.PrinterSettings.PrinterName = My.Forms.Principale.TextBox8.Text
                End If
                PrintPreviewDialog1.ShowDialog()
            End If
        End If
    End Sub
End Class
