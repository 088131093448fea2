' Loads suppliers from the MySQL Fornitori table into ComboBox8, fills the form's header fields
' from the chosen supplier, and works out page counts before opening a print preview.
' riempicomboclienti fills the combo list and the CLIENTE array in step, so riempidaticlienti can
' turn a SelectedIndex back into a supplier ID. riempidaticlienti also needs ComboBox7 and
' ComboBox1 to hold an invoice number and year. Button7_Click picks one of two print documents and
' sets NumPagine, NumeroRighe and the row counters as form fields before the preview is shown.
Imports MySql.Data.MySqlClient
Partial Public Class zModFatturaR
    Inherits System.Windows.Forms.Form

    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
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

    ''' <summary>
    ''' The connection string is built from the server, database, user and password text boxes on
    ''' Principale when the form instance is created, so later edits to those boxes do not change
    ''' it. objConnectionbis is built the same way; riempicomboclienti uses this connection and
    ''' riempidaticlienti uses that one, so each opens and closes its own.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    Dim objConnectionbis As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' Supplier IDs held at the same indexes as ComboBox8.Items; filled by riempicomboclienti and
    ''' read by riempidaticlienti.
    ''' </summary>
    Dim CLIENTE() As Integer
    Dim NumeroRighe As Integer
    Dim STARTC As Integer
    Dim ENDC As Integer
    ''' <summary>
    ''' Page total for the preview, set in Button7_Click; it is 1 even when the grid is empty.
    ''' </summary>
    Dim NumPagine As Integer
    Dim RIGHEfatte As Integer
    Dim RigaI As Integer
    ''' <summary>
    ''' Printed lines per page, either 20 or 14, chosen in Button7_Click.
    ''' </summary>
    Dim RigheAssegnatePerPagina As Integer

    Private Sub riempicomboclienti()
        On Error GoTo Err_Handler
        Dim f As Integer
        ComboBox8.Items.Clear()
        Dim strSQL As String
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' The count is read first so the array can be sized and the second reader stepped exactly
        ' that many times.
        strSQL = "SELECT count(*) FROM Fornitori"
        Dim objCmd As New MySqlCommand(strSQL, objConnection)
        Dim objDr As MySqlDataReader = objCmd.ExecuteReader
        objDr.Read()
        Dim numclienti As Integer
        numclienti = objDr(0)
        objDr.Close()
        If numclienti > 0 Then
            strSQL = "SELECT ID,RagioneSociale,Cognome,Nome FROM Fornitori ORDER BY RagioneSociale, Cognome, Nome"
            Dim objCmd2 As New MySqlCommand(strSQL, objConnection)
            Dim objDr2 As MySqlDataReader = objCmd2.ExecuteReader
            ReDim CLIENTE(numclienti)
            For f = 0 To numclienti - 1
                objDr2.Read()
                ' The company name is followed by surname and name in brackets when both are
                ' present, e.g. company X, surname Y, name Z gives "X (Y Z)". With no company name
                ' it shows "Y Z", and otherwise the company name alone.
                If objDr2(1).ToString <> "" And objDr2(2).ToString <> "" Then
                    ComboBox8.Items.Add(objDr2(1).ToString & " (" & objDr2(2).ToString & " " & objDr2(3).ToString & ")")
                ElseIf objDr2(1).ToString = "" And objDr2(2).ToString <> "" Then
                    ComboBox8.Items.Add(objDr2(2).ToString & " " & objDr2(3).ToString)
                Else
                    ComboBox8.Items.Add(objDr2(1).ToString)
                End If
                ' The ID goes in at the same index as the combo item, so SelectedIndex later maps
                ' back to the supplier ID.
                CLIENTE(f) = objDr2(0)
            Next f
            objDr2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
' Success also falls through to this label; Err.Number is 0 then and the routine exits. On an
' error a message is shown and a line is appended to Error.log in the startup folder. The line
' holds day/month/year, hour:minute, the error number, Erl and the description.
Err_Handler:  'Label in corrispondenza della linea di errore
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", (Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" + CStr(Date.Now.Hour) + ":" + CStr(Date.Now.Minute) + " - Error Number: " & Err.Number.ToString & " Line:" & Err.Erl.ToString & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf))
        Else
            Exit Sub  'se non c'è errore esci dalle routine 
        End If
    End Sub

    Private Sub riempidaticlienti()
        On Error GoTo Err_Handler
        Dim strSQL As String
        Dim Fatt As Integer
        If objConnectionbis.State = ConnectionState.Closed Then objConnectionbis.Open()
        ' An item must be selected in ComboBox8, because SelectedIndex is used directly as the
        ' index into CLIENTE.
        strSQL = "SELECT * FROM Fornitori WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""
        Dim objCmd As New MySqlCommand(strSQL, objConnectionbis)
        Dim objDr As MySqlDataReader = objCmd.ExecuteReader
        objDr.Read()
        ' Columns are read by ordinal from SELECT *, so these assignments depend on the column
        ' order of Fornitori. Ordinals 1 to 3 fill TextBox20, TextBox19 and TextBox21, which the
        ' test below uses to decide the heading choice.
        TextBox20.Text = objDr(1).ToString
        TextBox19.Text = objDr(2).ToString
        TextBox21.Text = objDr(3).ToString
        TextBox3.Text = objDr(7).ToString
        TextBox4.Text = objDr(8).ToString
        TextBox5.Text = objDr(9).ToString
        TextBox7.Text = objDr(10).ToString
        TextBox18.Text = objDr(11).ToString
        TextBox8.Text = objDr(17).ToString
        TextBox9.Text = objDr(4).ToString
        TextBox6.Text = CLIENTE(ComboBox8.SelectedIndex)
        TextBox22.Text = objDr(31).ToString
        objDr.Close()

        ' Finds the invoice whose number and year match ComboBox7 and ComboBox1 and whose
        ' Numerazione is empty; only the first returned row is read.
        strSQL = "SELECT ID FROM FattureR WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione ='')"
        Dim objCmdX3 As New MySqlCommand(strSQL, objConnectionbis)
        objCmdX3.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCmdX3.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim objDrX3 As MySqlDataReader = objCmdX3.ExecuteReader
        objDrX3.Read()
        Fatt = objDrX3(0)
        objDrX3.Close()
        strSQL = "SELECT Intestazione FROM ClienteFatturaR WHERE Fattura=" & Fatt & ""
        Dim objCmdX2 As New MySqlCommand(strSQL, objConnectionbis)
        Dim objDrX2 As MySqlDataReader = objCmdX2.ExecuteReader
        objDrX2.Read()
        ' "R" selects RadioButton1; any other value, empty included, selects RadioButton2.
        If objDrX2(0).ToString = "R" Then RadioButton1.Checked = True Else RadioButton2.Checked = True
        objDrX2.Close()
        ' The stored choice stands and the selector is shown only when all three fields are
        ' filled. If TextBox20 is filled but TextBox19 or TextBox21 is empty, RadioButton1 is
        ' forced. If TextBox20 is empty, RadioButton2 is forced, overriding what was read above.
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
        If objConnectionbis.State = ConnectionState.Open Then objConnectionbis.Close()
Err_Handler:  'Label in corrispondenza della linea di errore
        If Err.Number <> 0 Then
            ' The query may have stopped with the connection open, so it is closed before the
            ' error is reported.
            If objConnectionbis IsNot Nothing AndAlso objConnectionbis.State = ConnectionState.Open Then objConnectionbis.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", (Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" + CStr(Date.Now.Hour) + ":" + CStr(Date.Now.Minute) + " - Error Number: " & Err.Number.ToString & " Line:" & Err.Erl.ToString & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf))
        Else
            Exit Sub  'se non c'è errore esci dalle routine 
        End If
    End Sub


    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' Nothing happens while ComboBox1 still reads "Selezionare".
        If ComboBox1.Text <> "Selezionare" Then
            ' A MaxLength of 36 selects PrintDocument2 with a fixed 20 grid rows per page. Any
            ' other value selects PrintDocument1, which counts wrapped lines.
            If TextBox11.MaxLength = 36 Then

                If DataGridView1.Rows.Count = 0 Then
                    NumPagine = 1
                    NumeroRighe = 0
                Else
                    NumeroRighe = DataGridView1.Rows.Count
                    ' Int after subtracting 0.01 acts as a ceiling, because rows/20 always moves
                    ' in steps of 0.05. 20 rows gives Int(1.99) = 1, 21 gives Int(2.04) = 2, and
                    ' 40 gives Int(2.99) = 2.
                    NumPagine = Int(1 + ((DataGridView1.Rows.Count / 20) - 0.01))
                End If

                PrintPreviewDialog1 = New PrintPreviewDialog
                PrintPreviewDialog1.Document = PrintDocument2
                ' An empty printer name in Principale leaves the document's default printer in
                ' place.
                If Principale.TextBox8.Text <> "" Then
                    PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
                End If
                PrintPreviewDialog1.ShowDialog()
            Else
                ' The position counters are zeroed here, so each preview starts with fresh values.
                STARTC = 0
                ENDC = 0
                RIGHEfatte = 0
                RigaI = 0


                'PER DETERMINARE IL NUMERO DI RIGHE ALL'INTERNO DELLA DATAGRID
                'E QUINDI IL NUMERO DI PAGINE NECESSARIE DA ASSEGNARE AL MODELLO
                If DataGridView1.Rows.Count = 0 Then
                    NumPagine = 1
                    NumeroRighe = 0
                Else
                    NumeroRighe = 0
                    For K As Integer = 0 To DataGridView1.Rows.Count - 1
                        ' Each row adds the lines its column-3 text needs at 35 characters per
                        ' line. A length of 34 adds 1, 35 adds 2, and 70 adds 3.
                        NumeroRighe = NumeroRighe + (Int(DataGridView1.Rows(K).Cells(3).Value.ToString.Length / 35) + 1)
                    Next K
                    ' A total equal to the row count means no description wraps, so 20 lines fit
                    ' per page; any wrapping drops the page to 14.
                    If NumeroRighe = DataGridView1.Rows.Count Then
                        RigheAssegnatePerPagina = 20
                    Else
                        RigheAssegnatePerPagina = 14
                    End If
                    ' Same ceiling as above. 30 lines at 14 per page gives Int(1 + 2.142 - 0.01) =
                    ' 3 pages, and 28 lines gives Int(2.99) = 2.
                    NumPagine = Int(1 + ((NumeroRighe / RigheAssegnatePerPagina) - 0.01))
                End If
                PrintPreviewDialog1 = New PrintPreviewDialog
                PrintPreviewDialog1.Document = PrintDocument1
                If Principale.TextBox8.Text <> "" Then
                    PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
                End If
                PrintPreviewDialog1.ShowDialog()
            End If
        End If
    End Sub

End Class
