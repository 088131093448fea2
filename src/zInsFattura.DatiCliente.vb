' Fills a customer combo box from the Anagrafica table, copies the chosen customer's record into
' the detail fields, and opens a print preview whose page count depends on the grid rows.
' riempicomboclienti must run before riempidaticlienti: it fills CLIENTE so that slot Y holds the
' ID of combo item Y, and the detail loader finds its record through the combo's SelectedIndex.
' Both database routines share one connection, open it only when it is closed and close it before
' leaving, including on the error path, which shows a message and appends a line to Error.log.
Imports MySql.Data.MySqlClient
Imports System.IO
Imports Microsoft.Office.Interop

Partial Public Class zInsFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Built once, when the form instance is created, from the main form's text boxes; later edits
    ''' to those boxes do not change this instance's connection.
    ''' </summary>
    Private objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' Customer IDs in the same order as the combo items, so an item's index is also its slot here.
    ''' </summary>
    Private CLIENTE() As Int32

    Private NumeroRighe As Int32
    ''' <summary>
    ''' Page bookkeeping set by Button7_Click just before the print preview opens.
    ''' </summary>
    Private STARTC, ENDC, NumPagine As Int32
    Private RIGHEfatte As Int32
    Private RigaI As Int32
    Private RigheAssegnatePerPagina As Int32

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
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox

    Private Sub riempicomboclienti()
        On Error GoTo Exception

        Dim objCommand As MySqlCommand
        Dim objReader As MySqlDataReader

        ComboBox1.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim DESCRIZIONE1, SQLQ As String
        Dim NC As Int32

        DESCRIZIONE1 = ""

        ' The count sizes CLIENTE and bounds the read loop below; with zero customers the combo is
        ' simply left empty.
        SQLQ = "SELECT count(*) FROM Anagrafica"
        objCommand = New MySqlCommand(SQLQ, objConnection)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        NC = CType(objReader.Item(0), Int32)
        objReader.Close()

        If NC > 0 Then
            ReDim CLIENTE(0 To NC - 1)
            SQLQ = "SELECT ID,RagioneSociale,Cognome,Nome FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome"
            objCommand = New MySqlCommand(SQLQ, objConnection)
            objReader = objCommand.ExecuteReader()

            For Y = 0 To NC - 1
                objReader.Read()
                ' With a company name the label is "Company (Surname Name)"; with an empty company
                ' name it is just "Surname Name".
                If objReader.Item(1).ToString() <> "" Then
                    ComboBox1.Items.Add(objReader.Item(1) & " (" & objReader.Item(2) & " " & objReader.Item(3) & ")")
                Else
                    ComboBox1.Items.Add(objReader.Item(2) & " " & objReader.Item(3))
                End If
                ' Stored at the same Y as the item just added, which keeps the combo and the ID
                ' array aligned.
                CLIENTE(Y) = CType(objReader.Item(0), Int32)
            Next
            objReader.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Exit Sub
Exception:
        ' Reached only through On Error; a zero Err.Number means there is nothing to report.
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Name.ToString() & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' The log line's date and time are unpadded numbers (day/month/year, hour:minute), and
            ' Err.Erl is zero unless the source lines carry labels.
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
            Exit Sub
        End If

    End Sub

    Private Sub riempidaticlienti()
        On Error GoTo Exception

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim objCommand As MySqlCommand
        Dim objReader As MySqlDataReader

        Dim SQLQ As String
        ' The ID comes from CLIENTE at the combo's SelectedIndex; with no selection the index is
        ' -1 and the access fails into the error handler.
        SQLQ = "SELECT * FROM Anagrafica WHERE ID=" & "" & CLIENTE(ComboBox1.SelectedIndex) & ""

        objCommand = New MySqlCommand(SQLQ, objConnection)
            objReader = objCommand.ExecuteReader()
            objReader.Read()

            ' Columns are read by position, so these assignments depend on the column order of the
            ' Anagrafica table.
            TextBox20.Text = objReader.Item(1).ToString
            TextBox19.Text = objReader.Item(2).ToString
            TextBox21.Text = objReader.Item(3).ToString

            TextBox3.Text = objReader.Item(7).ToString
            TextBox4.Text = objReader.Item(8).ToString
            TextBox5.Text = objReader.Item(9).ToString
            TextBox7.Text = objReader.Item(10).ToString
            TextBox18.Text = objReader.Item(11).ToString

            TextBox8.Text = objReader.Item(17).ToString
            TextBox9.Text = objReader.Item(4).ToString

        ' The customer ID itself is shown, taken from the array rather than from the record.
        TextBox6.Text = CLIENTE(ComboBox1.SelectedIndex)
        TextBox22.Text = objReader.Item(31).ToString

        objReader.Close()


        ' Company, surname and name all present: the choice controls are shown. Company present
        ' but surname or name missing: they are hidden and RadioButton1 is forced. Company empty:
        ' hidden and RadioButton2 is forced.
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

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Exit Sub
Exception:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Name.ToString() & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
            Exit Sub
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        numerofattura()

        ' A MaxLength of 36 on TextBox11 selects the fixed layout printed by PrintDocument2, with
        ' 20 grid rows per page.
        If TextBox11.MaxLength = 36 Then

            If DataGridView1.Rows.Count = 0 Then
                NumPagine = 1
                NumeroRighe = 0
            Else
                NumeroRighe = DataGridView1.Rows.Count
                ' Subtracting 0.01 keeps exact multiples from adding a page: 20 rows gives
                ' Int(1.99) = 1, 21 rows gives Int(2.04) = 2, and 40 rows gives Int(2.99) = 2.
                NumPagine = CInt(Int(1 + ((DataGridView1.Rows.Count) / 20 - 0.01)))
            End If

            ' A fresh dialog is built on every click; the previous one is disposed first.
            If PrintPreviewDialog1 IsNot Nothing Then PrintPreviewDialog1.Dispose()
            PrintPreviewDialog1 = New PrintPreviewDialog()
            PrintPreviewDialog1.Document = PrintDocument2
            ' An empty printer name on the main form leaves the document's current printer
            ' unchanged.
            If My.Forms.Principale.TextBox8.Text <> "" Then
                PrintPreviewDialog1.Document.PrinterSettings.PrinterName = My.Forms.Principale.TextBox8.Text
            End If
            PrintPreviewDialog1.ShowDialog()

        Else
            ' Counters are reset so that each preview starts again from the first grid row.
            STARTC = 0
            ENDC = 0

            RIGHEfatte = 0
            RigaI = 0

            If DataGridView1.Rows.Count = 0 Then
                NumPagine = 1
                NumeroRighe = 0
            Else
                NumeroRighe = 0

                For I = 0 To DataGridView1.Rows.Count - 1
                    ' Each row takes one printed line per started 35 characters of its description
                    ' cell: a 34-character text gives 1 line, and a 70-character text gives Int(2)
                    ' + 1 = 3 lines.
                    NumeroRighe = CInt(NumeroRighe + (Int(DataGridView1.Rows(I).Cells(3).Value.ToString.Length / 35) + 1))
                Next

                ' If every description fits on one line, a page holds 20 lines; if any row wraps,
                ' the page holds 14.
                If NumeroRighe = DataGridView1.Rows.Count Then
                    RigheAssegnatePerPagina = 20
                Else
                    RigheAssegnatePerPagina = 14
                End If

                ' Same rounding as the fixed layout, applied to printed lines: 5 lines at 14 per
                ' page gives Int(1 + 0.357 - 0.01) = 1 page, and 15 lines gives Int(2.06) = 2
                ' pages.
                NumPagine = CInt(Int(1 + ((NumeroRighe) / RigheAssegnatePerPagina - 0.01)))

            End If

            ' As in the other branch, the old dialog is released before a new one is bound to
            ' PrintDocument1.
            If PrintPreviewDialog1 IsNot Nothing Then PrintPreviewDialog1.Dispose()
            PrintPreviewDialog1 = New PrintPreviewDialog()
            PrintPreviewDialog1.Document = PrintDocument1
            If My.Forms.Principale.TextBox8.Text <> "" Then
                PrintPreviewDialog1.Document.PrinterSettings.PrinterName = My.Forms.Principale.TextBox8.Text
            End If
            PrintPreviewDialog1.ShowDialog()

        End If

    End Sub


End Class
