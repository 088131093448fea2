' Fills the receipt form with the customer chosen in ComboBox1 and prepares page counts before
' opening a print preview. The customer lookup opens the shared Jet connection, reads one
' Anagrafica row into the text boxes, then shows or hides a choice of two radio buttons depending
' on which name fields came back filled. Printing follows one of two paths, chosen by
' TextBox11.MaxLength. One path counts grid rows at 20 per page and previews PrintDocument2. The
' other estimates wrapped lines and previews PrintDocument1. The paging fields are reset or set
' before the preview dialog is shown.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Drawing.Text

Partial Public Class InsRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The database path is read from Principale.TextBox5 once, when this form is constructed, so
    ''' later edits to that box do not reach this connection.
    ''' </summary>
    Private objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' Maps a ComboBox1 index to an Anagrafica ID, sized from NumeroClienti() at construction. A
    ''' SelectedIndex of -1 makes the lookup raise an error, which the handler below catches.
    ''' </summary>
    Private CLIENTE(NumeroClienti() + 1) As Integer
    Private NumeroRighe As Integer
    Private STARTC As Integer
    Private ENDC As Integer
    Private NumPagine As Integer
    Private RIGHEfatte As Integer
    Private RigaI As Integer
    Private RigheAssegnatePerPagina As Integer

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
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Opens the connection only if it is closed and closes it again on both the success path and
    ''' the error path. Any runtime error jumps to the logging handler.
    ''' </summary>
    Private Sub riempidaticlienti()
        On Error GoTo Gestione_Errore
        If Me.objConnection.State = ConnectionState.Closed Then Me.objConnection.Open()

        Dim cmdSelect As OleDbCommand
        Dim drResults As OleDbDataReader
        Dim sSQL As String
        sSQL = "SELECT * FROM Anagrafica WHERE ID=" & CLIENTE(ComboBox1.SelectedIndex) & ""
        cmdSelect = New OleDbCommand(sSQL, Me.objConnection)
        drResults = cmdSelect.ExecuteReader
        ' The result of Read is not checked, so when no row matches, the first field access raises
        ' an error and control passes to Gestione_Errore.
        drResults.Read()


        ' Columns are taken by ordinal position, so these assignments depend on the column order
        ' of Anagrafica.
        TextBox20.Text = drResults(1).ToString
        TextBox19.Text = drResults(2).ToString
        TextBox21.Text = drResults(3).ToString
        TextBox3.Text = drResults(7).ToString
        TextBox4.Text = drResults(8).ToString
        TextBox5.Text = drResults(9).ToString
        TextBox7.Text = drResults(10).ToString
        TextBox18.Text = drResults(11).ToString
        TextBox8.Text = drResults(17).ToString
        TextBox9.Text = drResults(4).ToString
        TextBox6.Text = CLIENTE(ComboBox1.SelectedIndex)
        TextBox22.Text = drResults(31).ToString

        drResults.Close()
        ' There are three cases. When all three name fields are filled, the choice controls are
        ' shown. When TextBox20 is filled but another is empty, they are hidden and RadioButton1
        ' is forced. When TextBox20 is empty, they are hidden and RadioButton2 is forced.
        If TextBox20.Text <> "" And (TextBox19.Text <> "" And TextBox21.Text <> "") Then
            Me.PictureBox3.Visible = True
            Me.Label28.Visible = True
            Me.RadioButton1.Visible = True
            Me.RadioButton2.Visible = True

        Else
            If TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then
                Me.PictureBox3.Visible = False
                Me.Label28.Visible = False
                Me.RadioButton1.Visible = False
                Me.RadioButton2.Visible = False
                Me.RadioButton1.Checked = True

            Else
                Me.PictureBox3.Visible = False
                Me.Label28.Visible = False
                Me.RadioButton1.Visible = False
                Me.RadioButton2.Visible = False
                Me.RadioButton2.Checked = True
            End If

        End If


        ' After a successful run, execution falls through the label, and Err.Number is 0, so the
        ' handler body is skipped.
        If Me.objConnection.State = ConnectionState.Open Then Me.objConnection.Close()
Gestione_Errore:
        If Err.Number <> 0 Then
            ' Closes whatever the failed run left open, then reports the error and appends one
            ' line to Error.log in the startup folder.
            If drResults IsNot Nothing AndAlso Not drResults.IsClosed Then drResults.Close()
            If Me.objConnection IsNot Nothing AndAlso Me.objConnection.State = ConnectionState.Open Then Me.objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim LogFile As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            Dim ErrLog = New String() {DateTime.Now.Day.ToString, "/", DateTime.Now.Month.ToString, "/", DateTime.Now.Year.ToString, " Ora:", DateTime.Now.Hour, ":", DateTime.Now.Minute, " - Error Number: ", Err.Number, " Line:", Err.Erl, " in Form ", Me.Name.ToString, " - Descrizione Tecnica: ", Err.Description, vbCrLf}
            System.IO.File.AppendAllText(LogFile, String.Concat(ErrLog))
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' A MaxLength of 36 selects the fixed layout, in which every grid row takes one slot on a
        ' page.
        If TextBox11.MaxLength = 36 Then
            If Me.DataGridView1.Rows.Count = 0 Then
                NumPagine = 1
                NumeroRighe = 0
            Else

                NumeroRighe = Me.DataGridView1.Rows.Count
                ' Subtracting 0.01 keeps exact multiples from adding a page. For example, 20 rows
                ' gives Int(1.99) = 1 page, while 21 rows gives Int(2.04) = 2 pages.
                NumPagine = Int(1 + (Me.DataGridView1.Rows.Count / 20 - 0.01))

            End If

            ' ---Preview---

            PrintPreviewDialog1 = New PrintPreviewDialog()
            PrintPreviewDialog1.Document = PrintDocument2

            'SE AL MOMENTO DELLA STAMPA è SETTATA UNA STAMPANTE (DA FILE OGGETTI), SI SOVRASCRIVE LA STAMPANTE PREDEFINITA DAL SISTEMA CON QUELLA IMPOSTATA QUI DALL'UTENTE
            If My.Forms.Principale.TextBox8.Text <> "" Then PrintPreviewDialog1.Document.PrinterSettings.PrinterName = My.Forms.Principale.TextBox8.Text

            PrintPreviewDialog1.ShowDialog()
            PrintPreviewDialog1.Dispose()

        Else
            ' Resets the paging counters so that a repeated preview starts again from the first
            ' row.
            STARTC = 0
            ENDC = 0
            RIGHEfatte = 0
            RigaI = 0
            If Me.DataGridView1.Rows.Count = 0 Then
                NumPagine = 1
                NumeroRighe = 0
            Else
                Dim C As Integer


                NumeroRighe = 0

                For C = 0 To Me.DataGridView1.Rows.Count - 1
                    ' Column 3 wraps at 35 characters. For example, a 70-character text counts
                    ' Int(2) + 1 = 3 lines, and a 34-character text counts 1 line.
                    NumeroRighe = NumeroRighe + (Int(Me.DataGridView1.Rows(C).Cells(3).Value.ToString.Length / 35) + 1)
                Next
                ' When every row fits on a single line, the page holds 20 rows. Otherwise it holds
                ' 14 lines.
                If NumeroRighe = Me.DataGridView1.Rows.Count Then
                    RigheAssegnatePerPagina = 20
                Else
                    RigheAssegnatePerPagina = 14

                End If

                ' For example, 30 lines at 14 per page gives Int(1 + 2.13) = 3 pages.
                NumPagine = Int(1 + (NumeroRighe / RigheAssegnatePerPagina - 0.01))

            End If

            ' ---Preview---

            PrintPreviewDialog1 = New PrintPreviewDialog()
            PrintPreviewDialog1.Document = PrintDocument1

            'SE AL MOMENTO DELLA STAMPA è SETTATA UNA STAMPANTE (DA FILE OGGETTI), SI SOVRASCRIVE LA STAMPANTE PREDEFINITA DAL SISTEMA CON QUELLA IMPOSTATA QUI DALL'UTENTE
            If My.Forms.Principale.TextBox8.Text <> "" Then PrintPreviewDialog1.Document.PrinterSettings.PrinterName = My.Forms.Principale.TextBox8.Text

            PrintPreviewDialog1.ShowDialog()
            PrintPreviewDialog1.Dispose()
        End If
    End Sub

End Class
