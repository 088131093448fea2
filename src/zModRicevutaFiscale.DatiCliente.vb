' Loads a client's registry record and a fiscal receipt's heading choice from MySQL into the
' form's controls, and prepares the paging counts before showing a print preview.
' riempidaticlienti runs three queries in order on one shared connection, opening and closing it
' and sending any runtime error to a handler that shows a message and appends to Error.log.
' Button7_Click picks one of two print documents, depending on TextBox11.MaxLength, and sets the
' page totals that printing relies on.
Imports System.IO
Imports MySql.Data.MySqlClient

Partial Public Class zModRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The connection string is built from Principale's text boxes once, when the form is
    ''' constructed, so later edits to those boxes do not reach this form.
    ''' </summary>
    Dim objConnectionbis As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' The paging counters below are computed or reset by Button7_Click before the preview is
    ''' shown.
    ''' </summary>
    Dim NumeroRighe As Integer
    Dim STARTC As Integer
    Dim ENDC As Integer
    Dim NumPagine As Integer
    Dim RIGHEfatte As Integer
    Dim RigaI As Integer
    Dim RigheAssegnatePerPagina As Integer

    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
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

    Private Sub riempidaticlienti()
        ' Any failure jumps to Error_, skipping the remaining steps; Error_ closes the connection.
        On Error GoTo Error_
        If objConnectionbis.State = ConnectionState.Closed Then objConnectionbis.Open()
        Dim objCommand As MySqlCommand
        Dim objDataReader As MySqlDataReader
        Dim objCommand1 As MySqlCommand
        Dim objDataReader1 As MySqlDataReader
        Dim objCommand2 As MySqlCommand
        Dim objDataReader2 As MySqlDataReader
        Dim strSQL As String
        Dim ID As Integer

        ' Fetches the client row whose ID is the CLIENTE value for ComboBox8's selected index; the
        ' fields below are read by column position, so changing the Anagrafica column order
        ' changes what each box shows.
        strSQL = "SELECT * FROM Anagrafica WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""
        objCommand = New MySqlCommand(strSQL, objConnectionbis)
        objDataReader = objCommand.ExecuteReader()
        ' If no row matches, Read returns False and the Item access that follows raises, so
        ' control passes to Error_.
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
        ' The receipt number and year from the two combo boxes are sent as parameters; the
        ' matching ID keys the heading lookup below.
        strSQL = "SELECT ID FROM RicevuteFiscali WHERE (Numero=@Numero AND Anno=@Anno)"
        objCommand1 = New MySqlCommand(strSQL, objConnectionbis)
        objCommand1.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand1.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objDataReader1 = objCommand1.ExecuteReader()
        objDataReader1.Read()
        ID = objDataReader1.Item(0)
        objDataReader1.Close()
        strSQL = "SELECT Intestazione FROM ClienteRicevutaFiscale WHERE Fattura=" & ID & ""
        objCommand2 = New MySqlCommand(strSQL, objConnectionbis)
        objDataReader2 = objCommand2.ExecuteReader()
        objDataReader2.Read()
        ' A stored heading of "R" checks RadioButton1; any other value checks RadioButton2.
        If objDataReader2.Item(0).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        objDataReader2.Close()
        ' The heading choice is shown only when all three boxes are filled. With only TextBox20
        ' filled it is hidden and forced to RadioButton1. With TextBox20 empty it is hidden and
        ' forced to RadioButton2, overriding the stored value.
        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then
            PictureBox3.Visible = True
            Label29.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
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
        ' On success execution falls through into Error_ with Err.Number at 0, so the handler
        ' block is skipped.
        If objConnectionbis.State = ConnectionState.Open Then objConnectionbis.Close()
Error_:
        ' Closes whichever readers are still open, then the connection, so a later call can open
        ' it again.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                       "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & _
                                          DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & _
                                          " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & _
                                          " - Error Number: " & Err.Number & " Line:" & Err.Erl & _
                                          " in Form " & Me.Name.ToString & _
                                          " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            If objDataReader IsNot Nothing AndAlso Not objDataReader.IsClosed Then objDataReader.Close()
            If objDataReader1 IsNot Nothing AndAlso Not objDataReader1.IsClosed Then objDataReader1.Close()
            If objDataReader2 IsNot Nothing AndAlso Not objDataReader2.IsClosed Then objDataReader2.Close()
            If objConnectionbis IsNot Nothing AndAlso objConnectionbis.State = ConnectionState.Open Then objConnectionbis.Close()
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' A MaxLength of 36 takes the fixed-row path, previewing PrintDocument2 at 20 rows per
        ' page.
        If TextBox11.MaxLength = 36 Then
            If DataGridView1.Rows.Count = 0 Then
                NumPagine = 1
                NumeroRighe = 0
            Else
                NumeroRighe = DataGridView1.Rows.Count
                ' Works as a ceiling: 40 rows gives Int(1 + 2 - 0.01) = 2 pages, and 41 rows gives
                ' Int(1 + 2.05 - 0.01) = 3.
                NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            End If
            PrintPreviewDialog1 = New PrintPreviewDialog()
            PrintPreviewDialog1.Document = PrintDocument2
            If Principale.TextBox8.Text <> "" Then PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text

            PrintPreviewDialog1.ShowDialog()
        Else
            ' The counters are reset so each preview starts paging from the first row.
            STARTC = 0
            ENDC = 0
            RIGHEfatte = 0
            RigaI = 0
            If DataGridView1.Rows.Count = 0 Then
                NumPagine = 1
                NumeroRighe = 0
            Else
                NumeroRighe = 0
                For g = 0 To DataGridView1.Rows.Count - 1
                    ' Each row counts as Int(length/35)+1 printed lines of its fourth cell's text:
                    ' 34 characters gives 1, and 70 gives Int(2)+1 = 3.
                    NumeroRighe = NumeroRighe + (Int(DataGridView1.Rows(g).Cells(3).Value.ToString.Length / 35) + 1)
                Next
                ' When every row fits on one line the page holds 20 rows; otherwise 14 lines per
                ' page are assigned.
                If NumeroRighe = DataGridView1.Rows.Count Then
                    RigheAssegnatePerPagina = 20
                Else
                    RigheAssegnatePerPagina = 14
                End If

                ' For example, 30 lines at 14 per page gives Int(1 + 2.142 - 0.01) = 3 pages.
                NumPagine = Int(1 + ((NumeroRighe / RigheAssegnatePerPagina) - 0.01))
            End If
            PrintPreviewDialog1 = New PrintPreviewDialog()
            PrintPreviewDialog1.Document = PrintDocument1
            ' An empty printer name in Principale leaves the document's default printer in place.
            If Principale.TextBox8.Text <> "" Then PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text

            PrintPreviewDialog1.ShowDialog()
        End If
    End Sub
End Class
