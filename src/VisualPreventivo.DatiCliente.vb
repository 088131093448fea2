' Loads the selected customer's registry record into this form's text boxes, then finds the
' current quote by number and year and reflects its stored heading type in two radio buttons. It
' also opens a print preview after working out the row and page counts. The customer list CLIENTE,
' the shared objConnection and the quote and year combos must be set before riempidaticlienti
' runs. The connection is opened on demand and closed at the end of a normal run.
Imports System.Data.OleDb
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports IMAPI_CDBurner
Imports MySql.Data.MySqlClient
Imports System.Math
Imports System.IO
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop

Partial Public Class VisualPreventivo
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Set by Button7_Click just before the preview opens: the grid's row count and the pages
    ''' needed at 20 rows per page.
    ''' </summary>
    Dim NumeroRighe, NumPagine As Integer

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
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView


    Private Sub riempidaticlienti()
        ' Any runtime error jumps to err_, where it is shown to the user and appended to Error.log
        ' in the application folder.
        On Error GoTo err_
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim myCommand1 As OleDbCommand
        Dim myCommand2 As OleDbCommand
        Dim myCommand3 As OleDbCommand
        Dim reader1 As OleDbDataReader
        Dim reader2 As OleDbDataReader
        Dim reader3 As OleDbDataReader


        ' CLIENTE maps the combo's selected index to the customer's ID.
        Dim strselect As String = "SELECT * FROM Anagrafica WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""
        myCommand1 = New OleDbCommand(strselect, objConnection)
        reader1 = myCommand1.ExecuteReader
        reader1.Read()
        ' Fields are read by column position, so these indexes depend on the column order of
        ' Anagrafica.
        TextBox20.Text = reader1(1).ToString
        TextBox19.Text = reader1(2).ToString
        TextBox21.Text = reader1(3).ToString
        TextBox3.Text = reader1(7).ToString
        TextBox4.Text = reader1(8).ToString
        TextBox5.Text = reader1(9).ToString
        TextBox7.Text = reader1(10).ToString
        TextBox18.Text = reader1(11).ToString
        TextBox8.Text = reader1(17).ToString
        TextBox9.Text = reader1(4).ToString
        ' TextBox6 shows the customer ID itself, not a column value.
        TextBox6.Text = CLIENTE(ComboBox8.SelectedIndex)
        TextBox22.Text = reader1(31).ToString
        reader1.Close()

        'guardare intestazione nel preventivo
        strselect = "SELECT ID FROM Preventivi WHERE (Numero=? AND Anno=?)"
        myCommand2 = New OleDbCommand(strselect, objConnection)
        myCommand2.Parameters.AddWithValue("@Numero", CInt(ComboBox7.Text))
        myCommand2.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
        reader2 = myCommand2.ExecuteReader
        reader2.Read()
        ' The quote's ID is the key that ClientePreventivo stores in its Fattura column.
        Dim Fattura As Integer = reader2(0)
        reader2.Close()
        strselect = "SELECT Intestazione FROM ClientePreventivo WHERE Fattura=" & Fattura & ""
        myCommand3 = New OleDbCommand(strselect, objConnection)
        reader3 = myCommand3.ExecuteReader
        reader3.Read()
        ' Heading "R" selects RadioButton1, and any other value selects RadioButton2.
        If reader3(0).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        reader3.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


err_:
        ' A normal run also reaches this label, but with Err.Number 0, so nothing is shown or
        ' logged.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\" & "Error.log", _
                               DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString + " Ora:" + (DateTime.Now.Hour).ToString + ":" + (DateTime.Now.Minute).ToString + " - Error Number: " + Err.Number.ToString + " Line:" + Err.Erl.ToString + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbCrLf)
        Else

        End If
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        If DataGridView1.Rows.Count = 0 Then
            NumPagine = 1
            NumeroRighe = 0
        Else
            NumeroRighe = DataGridView1.Rows.Count
            ' Subtracting 0.01 keeps exact multiples of 20 from adding a page. For example, 20
            ' rows gives Int(1.99)=1 and 21 rows gives Int(2.04)=2.
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
        End If
        ' A new dialog is created on each click and attached to the same PrintDocument1.
        PrintPreviewDialog1 = New PrintPreviewDialog
        PrintPreviewDialog1.Document = PrintDocument1

        ' The printer named in Principale.TextBox8 is used when it is filled in; otherwise the
        ' document's existing printer setting stays.
        If Principale.TextBox8.Text <> "" Then
            PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
        End If
        PrintPreviewDialog1.ShowDialog()

    End Sub

End Class
