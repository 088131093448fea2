' Loads suppliers from the Fornitori table into ComboBox8 and keeps their IDs in CLIENTE, one slot
' per item, in the same order. It then fills the form's text boxes and header radio buttons for
' the selected supplier and invoice, and sets up the row and page counts for a print preview.
' riempicomboclienti has to run before riempidaticlienti, because the second method finds the
' supplier ID by looking up CLIENTE at ComboBox8.SelectedIndex. Both methods open objConnection if
' it is closed and close it again when they finish normally.
Imports MySql.Data.MySqlClient
Partial Public Class zVisualFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds supplier IDs in step with ComboBox8: item i of the combo box has the ID CLIENTE(i).
    ''' </summary>
    Dim CLIENTE() As Integer
    Dim NumeroRighe As Integer
    ''' <summary>
    ''' STARTC, ENDC, RIGHEfatte and RigaI are reset to zero before the PrintDocument1 preview
    ''' opens.
    ''' </summary>
    Dim STARTC As Integer
    Dim ENDC As Integer
    Dim NumPagine As Integer
    Dim RIGHEfatte As Integer
    Dim RigaI As Integer
    ''' <summary>
    ''' Set to 20 when every grid row fits on one printed line, otherwise 14.
    ''' </summary>
    Dim RigheAssegnatePerPagina As Integer

    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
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

    Private Sub riempicomboclienti()
        On Error GoTo errorHandler
        Dim dtrA As MySqlDataReader
        Dim dtcA As MySqlCommand
        Dim dtrB As MySqlDataReader
        Dim dtcB As MySqlCommand
        Dim strSQL As String
        Dim Selezionate As Integer
        Dim i As Integer
        ComboBox8.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' The row count is read first so that CLIENTE can be sized and the loop below can be
        ' bounded.
        strSQL = "SELECT count(*) FROM Fornitori"
        dtcA = New MySqlCommand(strSQL, objConnection)
        dtrA = dtcA.ExecuteReader
        dtrA.Read()
        Selezionate = dtrA.Item(0)
        dtrA.Close()
        If Selezionate > 0 Then
            strSQL = "SELECT ID,RagioneSociale,Cognome,Nome FROM Fornitori ORDER BY RagioneSociale, Cognome, Nome"
            dtcB = New MySqlCommand(strSQL, objConnection)
            dtrB = dtcB.ExecuteReader
            ' ReDim uses Selezionate as the upper bound, so the array gets Selezionate+1 slots.
            ' For a count of 3, indices 0 to 3 exist and index 3 stays 0.
            ReDim CLIENTE(Selezionate)
            ' Reads exactly as many rows as the count returned.
            For i = 0 To Selezionate - 1
                dtrB.Read()
                ' With both RagioneSociale and Cognome present, the item reads "RagioneSociale
                ' (Cognome Nome)". With only Cognome present, it reads "Cognome Nome". Otherwise
                ' it is RagioneSociale alone, which may be empty.
                If dtrB.Item(1).ToString <> "" And dtrB.Item(2).ToString <> "" Then
                    ComboBox8.Items.Add(dtrB.Item(1).ToString & " (" & dtrB.Item(2).ToString & " " & dtrB.Item(3).ToString & ")")
                ElseIf dtrB.Item(1).ToString = "" And dtrB.Item(2).ToString <> "" Then
                    ComboBox8.Items.Add(dtrB.Item(2).ToString & " " & dtrB.Item(3).ToString)
                Else
                    ComboBox8.Items.Add(dtrB.Item(1).ToString)
                End If
                ' The ID is stored at the same index as the item just added, so SelectedIndex can
                ' later be mapped back to the ID.
                CLIENTE(i) = dtrB.Item(0)
            Next
            dtrB.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' This label is also reached after normal completion; Err.Number is then 0, so nothing is shown or
' logged.
errorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    Private Sub riempidaticlienti()
        On Error GoTo errorHandler
        Dim dtrA As MySqlDataReader
        Dim dtcA As MySqlCommand
        Dim dtrB As MySqlDataReader
        Dim dtcB As MySqlCommand
        Dim dtrC As MySqlDataReader
        Dim dtcC As MySqlCommand
        Dim strSQL As String
        Dim IDFattura As Integer
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        strSQL = "SELECT * FROM Fornitori WHERE ID=@ID"
        dtcA = New MySqlCommand(strSQL, objConnection)
        ' SelectedIndex must be 0 or greater; at -1 the array lookup raises an error, which goes
        ' to the handler.
        dtcA.Parameters.AddWithValue("@ID", CLIENTE(ComboBox8.SelectedIndex))
        dtrA = dtcA.ExecuteReader
        dtrA.Read()
        ' Fields are read by column position from SELECT *, so they depend on the column order of
        ' the Fornitori table.
        TextBox20.Text = dtrA.Item(1).ToString
        TextBox19.Text = dtrA.Item(2).ToString
        TextBox21.Text = dtrA.Item(3).ToString
        TextBox5.Text = dtrA.Item(7).ToString
        TextBox4.Text = dtrA.Item(8).ToString
        TextBox3.Text = dtrA.Item(9).ToString
        TextBox7.Text = dtrA.Item(10).ToString
        TextBox18.Text = dtrA.Item(11).ToString
        TextBox8.Text = dtrA.Item(17).ToString
        TextBox9.Text = dtrA.Item(4).ToString
        TextBox6.Text = CLIENTE(ComboBox8.SelectedIndex)
        TextBox22.Text = dtrA.Item(31).ToString
        dtrA.Close()
        ' Finds the invoice by the number in ComboBox7 and the year in ComboBox1, with an empty
        ' Numerazione. If no row matches, Read returns False and the Item(0) call below raises an
        ' error.
        strSQL = "SELECT ID FROM FattureR WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione='')"
        dtcB = New MySqlCommand(strSQL, objConnection)
        dtcB.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        dtcB.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        dtrB = dtcB.ExecuteReader
        dtrB.Read()
        IDFattura = dtrB.Item(0)
        dtrB.Close()
        strSQL = "SELECT Intestazione FROM ClienteFatturaR WHERE Fattura=@Fattura"
        dtcC = New MySqlCommand(strSQL, objConnection)
        dtcC.Parameters.AddWithValue("@Fattura", IDFattura)
        dtrC = dtcC.ExecuteReader
        dtrC.Read()
        ' The value "R" checks RadioButton1; any other value, including an empty one, checks
        ' RadioButton2.
        If dtrC.Item(0).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        dtrC.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
errorHandler:
        If Err.Number <> 0 Then
            ' On error, dtrB and the connection are closed here when they are still open, before
            ' the message is shown and logged.
            If dtrB IsNot Nothing AndAlso Not dtrB.IsClosed Then
                dtrB.Close()
            End If
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click


        ' "Selezionare" in the year combo box means no year has been chosen, so no preview is
        ' shown.
        If ComboBox1.Text = "Selezionare" Then
            Exit Sub
        Else
        End If
        ' A MaxLength of 36 selects PrintDocument2 with a fixed 20 rows per page; any other value
        ' selects PrintDocument1, which counts lines according to description length.
        If TextBox11.MaxLength = 36 Then

            If DataGridView1.Rows.Count = 0 Then
                NumPagine = 1
                NumeroRighe = 0
            Else
                NumeroRighe = DataGridView1.Rows.Count
                ' Subtracting 0.01 stops an exact multiple of 20 from adding a page. For example,
                ' 20 rows give Int(1.99) = 1 page and 21 rows give Int(2.04) = 2 pages.
                NumPagine = Int(1 + ((DataGridView1.Rows.Count / 20) - 0.01))
            End If

            PrintPreviewDialog1 = New PrintPreviewDialog
            PrintPreviewDialog1.Document = PrintDocument2
            ' A printer name set in Principale.TextBox8 is used when it is not empty; otherwise
            ' the document keeps its default printer.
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
                Dim a As Integer
                For a = 0 To DataGridView1.Rows.Count - 1
                    ' Each row adds Int(length/35)+1 printed lines for its column-3 text. For
                    ' example, 34 characters count as 1 line, 35 as 2 and 70 as 3.
                    NumeroRighe = NumeroRighe + (Int(DataGridView1.Rows(a).Cells(3).Value.ToString.Length / 35) + 1)
                Next
                ' The total equals the row count only when every row took a single line.
                If NumeroRighe = DataGridView1.Rows.Count Then
                    RigheAssegnatePerPagina = 20
                Else
                    RigheAssegnatePerPagina = 14
                End If
                ' Uses the same rounding as the other branch. For example, 30 lines at 14 per page
                ' give Int(1 + 2.14 - 0.01) = 3 pages.
                NumPagine = Int(1 + ((NumeroRighe / RigheAssegnatePerPagina) - 0.01))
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
