' Fills the customer panel of the quote window from MySQL and prepares a print preview of the
' quote rows. The fill routine runs three queries in sequence on the shared objConnection. The
' customer's Anagrafica row fills the text boxes. The quote's ID is found from its number and
' year. That ID selects the heading choice in ClientePreventivo. The print button sets the row and
' page counts in the form's fields before showing the preview of PrintDocument1.
Imports MySql.Data.MySqlClient
Partial Public Class zVisualPreventivo
    Inherits System.Windows.Forms.Form

#Region " Variabili Private "

    ''' <summary>
    ''' Both are set by Button7_Click just before the preview opens, with NumPagine at least 1.
    ''' </summary>
    Private NumeroRighe, NumPagine As Integer
#End Region

#Region " Controlli "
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
#End Region

#Region " Riempimento & Gestione Campi Cliente "
    ''' <summary>
    ''' The connection is opened only if closed and is closed again after all three readers. Any
    ''' failed step, including a query that finds no row, jumps to the error handler, which shows a
    ''' message and logs it.
    ''' </summary>
    Private Sub riempidaticlienti()
        ' ************************************************************************************
        ' Impongo il gestore delgi errori disponibile
        On Error GoTo ErrorHandler
        ' ************************************************************************************

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim objCommand As MySqlCommand
        Dim objReader As MySqlDataReader

        Dim objCommand2 As MySqlCommand
        Dim objReader2 As MySqlDataReader

        Dim objCommand3 As MySqlCommand
        Dim objReader3 As MySqlDataReader

        Dim numero As Integer

        ' CLIENTE must hold the IDs in the same order as the items of ComboBox8; a SelectedIndex
        ' of -1 raises an error here.
        Dim strSQl As String = "SELECT * FROM Anagrafica WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""
        objCommand = New MySqlCommand(strSQl, objConnection)
        objReader = objCommand.ExecuteReader()
        ' If no row matches, the Item calls below raise an error and control passes to
        ' ErrorHandler. The fields are read by column position, so they depend on the Anagrafica
        ' column order.
        objReader.Read()
        TextBox20.Text = objReader.Item(1).ToString
        TextBox19.Text = objReader.Item(2).ToString
        TextBox21.Text = objReader.Item(3).ToString
        TextBox3.Text = objReader.Item(7).ToString ' Citta
        TextBox4.Text = objReader.Item(8).ToString ' Localita
        TextBox5.Text = objReader.Item(9).ToString ' N
        TextBox7.Text = objReader.Item(10).ToString ' Indirizzo
        TextBox18.Text = objReader.Item(11).ToString ' CAP
        TextBox8.Text = objReader.Item(17).ToString ' Telefono
        TextBox9.Text = objReader.Item(4).ToString ' Riferimento
        TextBox6.Text = CLIENTE(ComboBox8.SelectedIndex)
        TextBox22.Text = objReader.Item(31).ToString ' email
        objReader.Close()

        ' Stampa

        strSQl = "SELECT ID FROM Preventivi WHERE (Numero=@Numero AND Anno=@Anno)"
        objCommand2 = New MySqlCommand(strSQl, objConnection)
        ' Numero and Anno come from the combo boxes' displayed text, so the quote is found by its
        ' number within its year.
        objCommand2.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objReader2 = objCommand2.ExecuteReader()
        objReader2.Read()
        ' This ID of the quote is the key matched against the Fattura column in the next query.
        numero = objReader2.Item(0)
        objReader2.Close()

        strSQl = "SELECT Intestazione FROM ClientePreventivo WHERE Fattura=" & numero & ""
        objCommand3 = New MySqlCommand(strSQl, objConnection)
        objReader3 = objCommand3.ExecuteReader()
        objReader3.Read()

        ' Only an exact uppercase "R" checks RadioButton1; any other value, including an empty
        ' one, checks RadioButton2.
        If objReader3.Item(0).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        objReader3.Close()

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        Exit Sub ' Esci dalla routine se non ci sono stati errori
ErrorHandler: ' Inizio gestore errori. 
        ' This guard returns without a message when no error is pending.
        If Err.Number = 0 Then Exit Sub ' Se non c'è stato errore esci.

        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

        ' *** Aggiungi un record al file Error.Log ***
        System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        ' ****
        Exit Sub ' Esci.

    End Sub
#End Region

#Region " Stampa "
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If DataGridView1.Rows.Count = 0 Then
            NumPagine = 1
            NumeroRighe = 0
        Else
            NumeroRighe = DataGridView1.Rows.Count
            ' The small offset stops an exact multiple of 20 from adding an extra page. For 40
            ' rows the value is 1 + 1.99 = 2.99, which gives 2 pages. For 45 rows it is 1 + 2.24,
            ' which gives 3 pages.
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
        End If
        ' A fresh dialog is created on each click and bound to the same PrintDocument1.
        PrintPreviewDialog1 = New PrintPreviewDialog()
        PrintPreviewDialog1.Document = PrintDocument1

        ' An empty name in the main form's TextBox8 leaves the printer settings as they are.
        If Principale.TextBox8.Text <> "" Then PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
        PrintPreviewDialog1.ShowDialog()
    End Sub
#End Region

End Class
