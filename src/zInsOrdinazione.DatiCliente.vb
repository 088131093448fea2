' Fills a supplier picker from the Fornitori table, copies the chosen row into the form's text
' boxes, and opens a print preview. riempicomboclienti must run before riempidaticlienti, because
' it fills the CLIENTE array whose positions match the combo entries, and riempidaticlienti looks
' up the ID by the combo's SelectedIndex. Both database methods open the shared objConnection only
' when it is closed, and close it before they return. Button7_Click sets NumeroRighe and NumPagine
' before it shows the preview of PrintDocument1.
Imports MySql.Data.MySqlClient
Imports Microsoft.Office.Interop
Imports System.Drawing.Printing
Imports System.IO

Partial Public Class zInsOrdinazione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds Fornitori IDs in the same order as the ComboBox1 items, so index i of the combo maps
    ''' to CLIENTE(i).
    ''' </summary>
    Dim CLIENTE() As Integer
    Dim NumeroRighe As Integer
    ''' <summary>
    ''' Page count for printing at 20 grid rows per page, set in Button7_Click.
    ''' </summary>
    Dim NumPagine As Integer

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

    Private Sub riempicomboclienti()
        ' Errors jump to gestErr; a normal run also falls through to that label, where Err.Number
        ' is 0 and nothing happens.
        On Error GoTo gestErr
        Dim NumRecord As Integer
        Dim Sql As String
        Dim cmd As MySqlCommand
        Dim dtr As MySqlDataReader

        ComboBox1.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Sql = "SELECT count(*) FROM Fornitori"
        cmd = New MySqlCommand(Sql, objConnection)
        dtr = cmd.ExecuteReader
        dtr.Read()
        ' The count sizes CLIENTE and bounds the read loop; with zero rows the array is not
        ' resized and the combo stays empty.
        NumRecord = dtr.Item(0)
        dtr.Close()
        If NumRecord > 0 Then
            ReDim CLIENTE(0 To NumRecord - 1)
            Sql = "SELECT ID,RagioneSociale,Cognome,Nome FROM Fornitori ORDER BY RagioneSociale, Cognome, Nome"
            Dim CMDd As New MySqlCommand(Sql, objConnection)
            Dim DTRd As MySqlDataReader = CMDd.ExecuteReader
            For xd = 0 To NumRecord - 1
                DTRd.Read()
                ' Rows with a blank RagioneSociale show "Cognome Nome"; others show
                ' "RagioneSociale (Cognome Nome)".
                If DTRd.Item(1).ToString = "" Then
                    ComboBox1.Items.Add(DTRd.Item(2) & " " & DTRd.Item(3))
                Else
                    ComboBox1.Items.Add(DTRd.Item(1) & " (" & DTRd.Item(2) & " " & DTRd.Item(3) & ")") 'visualizzo la ragsoc se presente
                End If
                CLIENTE(xd) = DTRd.Item(0)
            Next xd
            DTRd.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' On error the connection is closed and a message is shown. A line with day/month/year,
' hour:minute, error number, Err.Erl and description is then appended to Error.log in the startup
' folder.
gestErr: If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str$(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim filePathE As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(filePathE, _
                DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & "" & vbNewLine)
        End If
    End Sub

    Private Sub riempidaticlienti()
        On Error GoTo gestErr
        Dim Sql As String
        Dim cmd As MySqlCommand
        Dim dtr As MySqlDataReader

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Sql = "SELECT * FROM Fornitori WHERE ID=@ID"
        cmd = New MySqlCommand(Sql, objConnection)
        ' Needs a combo selection made after riempicomboclienti; a SelectedIndex of -1 raises an
        ' error that goes to gestErr.
        cmd.Parameters.AddWithValue("@ID", CLIENTE(ComboBox1.SelectedIndex))
        dtr = cmd.ExecuteReader
        dtr.Read()

        ' Columns are read by position from SELECT *, so which value lands in each text box
        ' depends on the column order of Fornitori.
        TextBox20.Text = dtr.Item(1).ToString
        TextBox19.Text = dtr.Item(2).ToString
        TextBox21.Text = dtr.Item(3).ToString
        TextBox3.Text = dtr.Item(7).ToString
        TextBox4.Text = dtr.Item(8).ToString
        TextBox5.Text = dtr.Item(9).ToString
        TextBox7.Text = dtr.Item(10).ToString
        TextBox18.Text = dtr.Item(11).ToString
        TextBox8.Text = dtr.Item(17).ToString
        TextBox9.Text = dtr.Item(4).ToString
        TextBox6.Text = CLIENTE(ComboBox1.SelectedIndex)
        TextBox22.Text = dtr.Item(31).ToString

        dtr.Close()

        ' If columns 1, 2 and 3 are all filled, the radio choice is shown to the user. If column 1
        ' is filled but 2 or 3 is blank, the choice is hidden and RadioButton1 is checked. If
        ' column 1 is blank, it is hidden and RadioButton2 is checked.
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
gestErr: If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str$(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim filePathE As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(filePathE, _
             DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & "" & vbNewLine)
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        numerofattura()
        ' An empty grid still yields one page, with zero rows.
        If DataGridView1.Rows.Count = 0 Then
            NumPagine = 1
            NumeroRighe = 0
        Else
            NumeroRighe = DataGridView1.Rows.Count
            ' Subtracting 0.01 before Int keeps exact multiples of 20 from adding a page: 20 rows
            ' gives Int(1.99)=1, 21 gives Int(2.04)=2, and 40 gives Int(2.99)=2.
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
        End If

        ' A new dialog is built on each click, and the previous one is disposed first.
        If PrintPreviewDialog1 IsNot Nothing Then PrintPreviewDialog1.Dispose()
        PrintPreviewDialog1 = New PrintPreviewDialog
        PrintPreviewDialog1.Document = PrintDocument1
        ' When Principale.TextBox8 is not empty, it names the printer; otherwise the document
        ' keeps its current printer setting.
        If Principale.TextBox8.Text <> "" Then
            PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
        End If
        PrintPreviewDialog1.ShowDialog()

    End Sub

End Class
