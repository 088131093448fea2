' Fills the customer panel of the DDT form and opens the print preview. The fill routine reads the
' selected record from Fornitori into the text boxes, then finds the DDT ID from the chosen number
' and year. That ID picks the Intestazione flag in ClienteDDT, which sets the radio buttons before
' the filled name fields decide whether the choice is shown. The print button sets NumeroRighe and
' NumPagine before the preview runs, so the page events of PrintDocument1 can read them.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.IO

Partial Public Class ModDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Row count and page count set by Button7_Click just before the preview is shown.
    ''' </summary>
    Dim NumeroRighe As Integer
    Dim NumPagine As Integer

    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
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
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView

    ' SUBROUTINE DI RIEMPIMENTO DEI DATI DEL CLIENTE SCELTO
    Private Sub riempidaticlienti()
        ' Any failure jumps to Errore, leaving the remaining steps undone.
        On Error GoTo Errore
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim intestazione As String
        Dim numero As Integer

        ' The record ID comes from the CLIENTE array at the position of the selected ComboBox8
        ' item, so the array and the combo list must share the same order.
        Dim sqlcomando As String = "SELECT * FROM Fornitori WHERE ID=" & CLIENTE(Me.ComboBox8.SelectedIndex) & ""
        Dim objCommand5 As New OleDbCommand(sqlcomando, objConnection)
        Dim lettoreCliente As OleDbDataReader = objCommand5.ExecuteReader
        lettoreCliente.Read()
        ' Columns are read by position from SELECT *, so the assignments depend on the column
        ' order of the Fornitori table, not on field names.
        Me.TextBox20.Text = lettoreCliente(1).ToString
        Me.TextBox19.Text = lettoreCliente(2).ToString
        Me.TextBox21.Text = lettoreCliente(3).ToString
        Me.TextBox3.Text = lettoreCliente(7).ToString
        Me.TextBox4.Text = lettoreCliente(8).ToString
        Me.TextBox5.Text = lettoreCliente(9).ToString
        Me.TextBox7.Text = lettoreCliente(10).ToString
        Me.TextBox18.Text = lettoreCliente(11).ToString
        Me.TextBox8.Text = lettoreCliente(17).ToString
        Me.TextBox9.Text = lettoreCliente(4).ToString
        Me.TextBox6.Text = CLIENTE(Me.ComboBox8.SelectedIndex)
        Me.TextBox22.Text = lettoreCliente(31).ToString
        lettoreCliente.Close()

        ' OleDb binds ? placeholders by position, so the number must be added before the year.
        sqlcomando = "SELECT ID FROM DDT WHERE (Numero=? AND Anno=?)"
        Dim objCommand4 As New OleDbCommand(sqlcomando, objConnection)
        ' Non-numeric text in either combo makes CInt fail, which lands in the error handler.
        objCommand4.Parameters.AddWithValue("?", CInt(Me.ComboBox7.Text))
        objCommand4.Parameters.AddWithValue("?", CInt(Me.ComboBox1.Text))
        Dim lettoreDDT As OleDbDataReader = objCommand4.ExecuteReader
        lettoreDDT.Read()

        numero = lettoreDDT(0)
        lettoreDDT.Close()

        ' The DDT ID found above is the key matched against the Fattura column.
        sqlcomando = "SELECT Intestazione FROM ClienteDDT WHERE Fattura=" & numero & ""
        Dim objCommand6 As New OleDbCommand(sqlcomando, objConnection)
        Dim lettoreIntestazione As OleDbDataReader = objCommand6.ExecuteReader
        lettoreIntestazione.Read()

        intestazione = lettoreIntestazione(0).ToString

        ' Only the exact value "R" selects RadioButton1; any other value, including an empty one,
        ' selects RadioButton2.
        If intestazione = "R" Then Me.RadioButton1.Checked = True Else Me.RadioButton2.Checked = True
        lettoreIntestazione.Close()

        ' The choice is offered only when all three name fields are filled.
        If Me.TextBox20.Text <> "" And (Me.TextBox19.Text <> "" And Me.TextBox21.Text <> "") Then
            Me.PictureBox3.Visible = True
            Me.Label29.Visible = True
            Me.RadioButton1.Visible = True
            Me.RadioButton2.Visible = True
        ElseIf Me.TextBox20.Text <> "" And (Me.TextBox19.Text = "" Or Me.TextBox21.Text = "") Then
            Me.PictureBox3.Visible = False
            Me.Label29.Visible = False
            Me.RadioButton1.Visible = False
            Me.RadioButton2.Visible = False
            Me.RadioButton1.Checked = True
        Else
            Me.PictureBox3.Visible = False
            Me.Label29.Visible = False
            Me.RadioButton1.Visible = False
            Me.RadioButton2.Visible = False
            Me.RadioButton2.Checked = True
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
' Normal flow also falls through to this label, so Err.Number separates real errors from the
' ordinary end.
Errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim elencoerrori As String = Application.StartupPath & "\Error.log"
            ' The log line records day/month/year, hour:minute, error number, Erl line, form name
            ' and description, and is appended to Error.log in the startup folder.
            File.AppendAllText(elencoerrori, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute _
            & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            If lettoreDDT IsNot Nothing AndAlso Not lettoreDDT.IsClosed Then lettoreDDT.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click

        If Me.DataGridView1.Rows.Count = 0 Then
            NumPagine = 1
            NumeroRighe = 0
        Else
            NumeroRighe = Me.DataGridView1.Rows.Count
            ' Twenty rows per page, rounded up; for example, 45 rows gives Int(1 + 2.25 - 0.01) =
            ' 3 pages, while 40 rows gives Int(2.99) = 2 pages.
            NumPagine = Int(1 + ((Me.DataGridView1.Rows.Count / 20) - 0.01))
        End If

        PrintPreviewDialog1 = New PrintPreviewDialog()
        PrintPreviewDialog1.Document = PrintDocument1
        ' An empty TextBox8 on Principale leaves the default printer in place.
        If Principale.TextBox8.Text <> "" Then PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text 'sTampante
        PrintPreviewDialog1.ShowDialog()
        PrintPreviewDialog1.Dispose()
    End Sub
End Class
