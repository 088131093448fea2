' Fills a combo with the records of the Fornitori table, loads the chosen record into the form's
' text boxes, and opens a print preview of the grid at 20 rows per page. riempicomboclienti must
' run before riempidaticlienti, because the second looks up the record ID in CLIENTE at the
' combo's selected index. Both methods share objConnection. They open it only if it is closed and
' close it when done. On any error they show a message box and append a dated line with the error
' number, line and description to Error.log in the startup folder.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class InsOrdinazione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Record IDs kept parallel to ComboBox1's items, so item j of the combo has its ID at
    ''' CLIENTE(j); both are filled in the same loop.
    ''' </summary>
    Dim CLIENTE() As Integer
    ''' <summary>
    ''' Row count of DataGridView1, or 0 for an empty grid, set by Button7_Click just before the
    ''' preview opens.
    ''' </summary>
    Private NumeroRighe As Integer
    ''' <summary>
    ''' Number of pages at 20 rows per page, at least 1, set by Button7_Click together with
    ''' NumeroRighe.
    ''' </summary>
    Private NumPagine As Integer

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

    ''' <summary>
    ''' Runs two queries on the same connection. The first counts the rows so CLIENTE can be sized
    ''' exactly; the second reads them sorted by company name, surname and first name.
    ''' </summary>
    Private Sub riempicomboclienti()
        On Error GoTo err1
        Dim objSelectCommand As OleDbCommand
        Dim objDataReader As OleDbDataReader
        Dim count As Integer

        ComboBox1.Items.Clear()

        ' Apro il database
        If objConnection.State = ConnectionState.Closed Then       '= chiuso
            objConnection.Open()
        End If

        Dim strSQL As String = "SELECT count(*) FROM Fornitori"
        objSelectCommand = New OleDbCommand(strSQL, objConnection)
        objDataReader = objSelectCommand.ExecuteReader
        objDataReader.Read()
        count = objDataReader(0)
        ' The count reader is closed before the second command executes on the same connection.
        objDataReader.Close()

        ' With zero rows the combo stays empty and CLIENTE is not resized, so it keeps whatever it
        ' held before.
        If count > 0 Then
            ReDim CLIENTE(0 To count - 1)
            strSQL = "SELECT ID,RagioneSociale,Cognome,Nome FROM Fornitori ORDER BY RagioneSociale, Cognome, Nome"
            Dim objcommand As OleDbCommand = New OleDbCommand(strSQL, objConnection)
            objDataReader = objcommand.ExecuteReader
            Dim objReader As OleDbDataReader = objDataReader
            Dim j As Integer
            For j = 0 To count - 1
                objReader.Read()

                ' A record with company name X, surname Y and first name Z shows as "X (Y Z)";
                ' with an empty company name it shows as "Y Z".
                If objReader(1).ToString <> "" Then

                    ComboBox1.Items.Add(objReader(1) & " (" & objReader(2) & " " & objReader(3) & ")")
                Else
                    ComboBox1.Items.Add(objReader(2) & " " & objReader(3))
                End If
                ' Stores the ID at the same index the item just got in the combo, which keeps the
                ' two lists aligned.
                CLIENTE(j) = objReader(0)
            Next


            objReader.Close()

        End If

        ' chiudo il database
        If objConnection.State = ConnectionState.Open Then 'Open significa Aperto
            objConnection.Close()
        End If


        Exit Sub
        ' leggo gli errori
err1:
        ' An error lands here past the Close, so the reader and the connection are closed below
        ' after the error is reported.
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & _
               "Contattare il Fornitore del Software per segnalare l'errore.")

        ' scrivo gli errori nel file di Log
        File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        If objDataReader IsNot Nothing AndAlso Not objDataReader.IsClosed Then
            objDataReader.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

    ''' <summary>
    ''' Reads the whole record of the selected combo item and decides whether the extra controls and
    ''' radio buttons are shown.
    ''' </summary>
    Private Sub riempidaticlienti()

        On Error GoTo err1
        Dim objSelectCommand As OleDbCommand
        Dim objDataReader As OleDbDataReader

        ' Apro il database
        If objConnection.State = ConnectionState.Closed Then       '= chiuso
            objConnection.Open()
        End If

        Dim strSQL As String = "SELECT * FROM Fornitori WHERE ID=?"
        objSelectCommand = New OleDbCommand(strSQL, objConnection)
        ' OleDb binds "?" placeholders by position, so the parameter name is ignored. With no item
        ' selected, SelectedIndex is -1, CLIENTE(-1) raises, and control jumps to err1.
        objSelectCommand.Parameters.AddWithValue("?", CLIENTE(ComboBox1.SelectedIndex))
        objDataReader = objSelectCommand.ExecuteReader
        objDataReader.Read()

        ' Columns are read by ordinal, so these assignments depend on the column order of
        ' Fornitori as returned by SELECT *.
        TextBox20.Text = objDataReader(1).ToString
        TextBox19.Text = objDataReader(2).ToString
        TextBox21.Text = objDataReader(3).ToString
        TextBox3.Text = objDataReader(7).ToString
        TextBox4.Text = objDataReader(8).ToString
        TextBox5.Text = objDataReader(9).ToString

        TextBox7.Text = objDataReader(10).ToString
        TextBox18.Text = objDataReader(11).ToString
        TextBox8.Text = objDataReader(17).ToString
        TextBox9.Text = objDataReader(4).ToString
        ' The ID shown comes from CLIENTE, not from the reader.
        TextBox6.Text = CLIENTE(ComboBox1.SelectedIndex)

        TextBox22.Text = objDataReader(31).ToString

        objDataReader.Close()

        ' Three cases. If TextBox20, TextBox19 and TextBox21 are all filled, the extra controls
        ' are shown. If TextBox20 is filled but either of the others is empty, they are hidden and
        ' RadioButton1 is checked. If TextBox20 is empty, they are hidden and RadioButton2 is
        ' checked.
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

        ' chiudo il database
        If objConnection.State = ConnectionState.Open Then 'Open significa Aperto
            objConnection.Close()
        End If


        Exit Sub
        ' leggo gli errori
err1:
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & _
               "Contattare il Fornitore del Software per segnalare l'errore.")

        ' scrivo gli errori nel file di Log
        File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Sets the row and page counts, then builds a fresh print preview for PrintDocument1 and shows
    ''' it modally.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click


        numerofattura()

        If DataGridView1.Rows.Count = 0 Then

            NumPagine = 1
            NumeroRighe = 0

        Else

            ' The 0.01 keeps exact multiples from rounding up a page. For 20 rows, 1 + 1 - 0.01 =
            ' 1.99 gives 1 page. For 21 rows, 1 + 1.05 - 0.01 = 2.04 gives 2 pages.
            NumeroRighe = DataGridView1.Rows.Count
            ' aggiunta virgola per far tornare i calcoli
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))

        End If


        ' (TEST) viene stampato il Print Preview

        If PrintPreviewDialog1 IsNot Nothing Then PrintPreviewDialog1.Dispose()
        ' The previous dialog is disposed and replaced on each click, so every preview starts from
        ' a new instance.
        PrintPreviewDialog1 = New PrintPreviewDialog()
        PrintPreviewDialog1.Document = PrintDocument1

        ' seleziono la stampante personalizzata
        If Principale.TextBox8.Text <> "" Then

            ' An empty TextBox8 on Principale leaves the printer settings as they are; otherwise
            ' its text selects the printer by name.
            PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text

        End If

        PrintPreviewDialog1.ShowDialog()

    End Sub

End Class
