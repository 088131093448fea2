' Fills a customer combo box from the Anagrafica table, copies the selected customer's record into
' the form's text boxes, and prepares an invoice print preview. riempicomboclienti builds the
' combo list together with the CLIENTE array, so combo index i maps to a record ID;
' riempidaticlienti depends on that mapping, so the list must be filled before a selection is
' read. Both methods open the shared connection only when it is closed and close it at the end.
' Button7_Click stores row and page counts in class-level fields before showing the preview.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.ComponentModel





Partial Public Class InsFattura


    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The database path is read from Principale.TextBox5 once, when this form instance is created.
    ''' </summary>
    Private objConnection As New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' CLIENTE(i) holds the Anagrafica ID of combo item i, in the same order.
    ''' </summary>
    Dim CLIENTE() As Integer
    ''' <summary>
    ''' Layout counters set by Button7_Click; STARTC, ENDC, RIGHEfatte and RigaI are reset only in
    ''' its second branch.
    ''' </summary>
    Dim NumeroRighe, STARTC, ENDC, NumPagine, RIGHEfatte, RigaI, RigheAssegnatePerPagina As Integer

    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox

    Private Sub riempicomboclienti()
        ' Any runtime error jumps to Fine, which closes open readers and the connection, shows a
        ' message and appends a line to Error.log.
        On Error GoTo Fine


        Dim numero As Integer
        Dim READER1 As OleDbDataReader


        Dim COMMAND As OleDbCommand
        Dim READER As OleDbDataReader
        Dim SQL As String
        ComboBox1.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        SQL = "SELECT count(*) FROM Anagrafica"
        COMMAND = New OleDbCommand(SQL, objConnection)
        READER = COMMAND.ExecuteReader

        READER.Read()
        ' The row count sizes CLIENTE and sets how many rows the second query reads.
        numero = READER.Item(0)
        READER.Close()
        ' With zero rows the combo stays empty and CLIENTE keeps whatever an earlier call left in
        ' it.
        If numero > 0 Then
            ReDim CLIENTE(0 To numero - 1)
            SQL = "SELECT ID,RagioneSociale,Cognome,Nome FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome"
            Dim COMMAND1 As OleDbCommand

            COMMAND1 = New OleDbCommand(SQL, objConnection)
            READER1 = COMMAND1.ExecuteReader

            For i As Integer = 0 To numero - 1
                READER1.Read()
                ' A company name gives "Bar Sport (Rossi Mario)"; without one the label is just
                ' "Rossi Mario".
                If READER1.Item(1).ToString <> "" Then
                    ComboBox1.Items.Add(READER1.Item(1) & " (" & READER1.Item(2) & " " & READER1.Item(3) & ")")
                Else
                    ComboBox1.Items.Add(READER1.Item(2) & " " & READER1.Item(3))
                End If
                ' Storing the ID at the same index as the combo item keeps the two lists aligned.
                CLIENTE(i) = READER1.Item(0)

            Next
            READER1.Close()

        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
' The normal path also reaches Fine; with Err.Number 0 it simply exits.
Fine:

        If Err.Number <> 0 Then
            If READER IsNot Nothing AndAlso Not READER.IsClosed Then READER.Close()
            If READER1 IsNot Nothing AndAlso Not READER1.IsClosed Then READER1.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" + Str(Err.Number) + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")

            System.IO.File.AppendAllText(Application.StartupPath + "\Error.log", Now.Day.ToString + "/" + Now.Month.ToString + "/" + Now.Year.ToString + " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
            Exit Sub
        End If


    End Sub


    Private Sub riempidaticlienti()
        On Error GoTo Fine
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim COMMAND As OleDbCommand
        Dim READER As OleDbDataReader
        Dim SQL As String

        ' A SelectedIndex of -1 raises an index error, which is handled at Fine.
        SQL = "SELECT * FROM Anagrafica WHERE ID=" & CLIENTE(ComboBox1.SelectedIndex) & ""
        COMMAND = New OleDbCommand(SQL, objConnection)

        READER = COMMAND.ExecuteReader


        READER.Read()

        ' Columns are read by ordinal position, so a change in the Anagrafica column order shifts
        ' every field.
        TextBox20.Text = READER.Item(1).ToString
        TextBox19.Text = READER.Item(2).ToString
        TextBox21.Text = READER.Item(3).ToString
        TextBox3.Text = READER.Item(7).ToString
        TextBox4.Text = READER.Item(8).ToString
        TextBox5.Text = READER.Item(9).ToString
        TextBox7.Text = READER.Item(10).ToString
        TextBox18.Text = READER.Item(11).ToString
        TextBox8.Text = READER.Item(17).ToString
        TextBox9.Text = READER.Item(4).ToString
        TextBox6.Text = CLIENTE(ComboBox1.SelectedIndex)
        TextBox22.Text = READER.Item(31).ToString

        READER.Close()

        ' When columns 1, 2 and 3 are all filled, the user may choose with the radio buttons; when
        ' column 1 is filled but 2 or 3 is empty, RadioButton1 is forced; when column 1 is empty,
        ' RadioButton2 is forced.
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
Fine:

        If Err.Number <> 0 Then
            If READER IsNot Nothing AndAlso Not READER.IsClosed Then READER.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" + Str(Err.Number) + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")

            System.IO.File.AppendAllText(Application.StartupPath + "\Error.log", Now.Day.ToString + "/" + Now.Month.ToString + "/" + Now.Year.ToString + " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
            Exit Sub
        End If


    End Sub



    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click


        numerofattura()

        ' A MaxLength of 36 selects PrintDocument2 with a fixed 20 rows per page; any other value
        ' selects PrintDocument1, where long descriptions take more lines.
        If TextBox11.MaxLength = 36 Then


            If DataGridView1.Rows.Count = 0 Then
                NumPagine = 1
                NumeroRighe = 0
            Else
                NumeroRighe = DataGridView1.Rows.Count
                ' The -0.01 stops an exact multiple from adding a page: 20 rows gives Int(1.99) =
                ' 1 page, and 21 rows gives Int(2.04) = 2 pages.
                NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            End If


            ' A fresh dialog is created on each click, and the previous one is disposed first.
            If PrintPreviewDialog1 IsNot Nothing Then PrintPreviewDialog1.Dispose()
            PrintPreviewDialog1 = New PrintPreviewDialog()
            PrintPreviewDialog1.Document = PrintDocument2

            ' An empty printer name leaves the document on the default printer.
            If Principale.TextBox8.Text <> "" Then
                PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
            End If

            PrintPreviewDialog1.ShowDialog()

        Else
            ' These counters are cleared so that a new preview starts from the first row.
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
                    ' Each row takes one line plus one more for each full 35 characters in column
                    ' 3: 34 characters give 1 line, 70 give 3.
                    NumeroRighe = NumeroRighe + (Int(DataGridView1.Rows(i).Cells(3).Value.ToString.Length / 35) + 1)
                Next

                ' If no row wraps, a page holds 20 lines; if any row wraps, it holds 14.
                If NumeroRighe = DataGridView1.Rows.Count Then
                    RigheAssegnatePerPagina = 20
                Else
                    RigheAssegnatePerPagina = 14
                End If

                ' For example, 30 lines at 14 per page gives Int(1 + 2.14 - 0.01) = Int(3.13) = 3
                ' pages.
                NumPagine = Int(1 + (NumeroRighe / RigheAssegnatePerPagina - 0.01))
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
