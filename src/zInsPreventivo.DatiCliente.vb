Imports MySql.Data.MySqlClient
Partial Public Class zInsPreventivo
    Inherits System.Windows.Forms.Form

    Private NumeroRighe As Integer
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

    Private Sub riempidaticlienti() 'Riempe i dati del cliente
        On Error GoTo Err_
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' The selected index is used as a position in CLIENTE, so CLIENTE must hold the customer
        ' IDs in the same order as the ComboBox1 items.
        Dim SQLStr As String = "SELECT * FROM Anagrafica WHERE ID=" & CLIENTE(ComboBox1.SelectedIndex) & ""     'Trova i dati del cliente
        Dim objCommand As New MySqlCommand(SQLStr, objConnection)     'Salva il comando da eseguire su SQL
        Dim objDataReader As MySqlDataReader = objCommand.ExecuteReader()       'Legga il comando
        ' If no row matches, the field reads below raise an error and jump to Err_.
        objDataReader.Read()              'Comincia ad eseguilo linea per linea
        ' Fields are read by position from SELECT *, so the Anagrafica column order must stay as
        ' it is, with at least 32 columns.
        TextBox20.Text = objDataReader(1).ToString()
        TextBox19.Text = objDataReader(2).ToString()      'Immetti nella textbox il nome del cliente
        TextBox21.Text = objDataReader(3).ToString()      'Immetti nella textbox il cognome del cliente
        TextBox3.Text = objDataReader(7).ToString()     'Immetti nella textbox l'indirizzo del cliente riportato nell'anagrafica
        TextBox4.Text = objDataReader(8).ToString() 'Immetti nella textbox l'indirizzo n del cliente riportato nell'anagrafica
        TextBox5.Text = objDataReader(9).ToString()   'Immetti nella textbox la citta del cliente
        TextBox7.Text = objDataReader(10).ToString()   'Immetti nella textbox la provincia del cliente
        TextBox18.Text = objDataReader(11).ToString() 'Immetti nella textbox il cap del cliente
        TextBox8.Text = objDataReader(17).ToString 'Telefono
        TextBox9.Text = objDataReader(4).ToString 'codice
        TextBox6.Text = CLIENTE(ComboBox1.SelectedIndex)
        TextBox22.Text = objDataReader(31).ToString 'Codice Esenzione
        objDataReader.Close()     'Chiudi l'esecuzione a linee e iniziane un'altra

        ' With all three boxes filled, the choice is left to the user. Otherwise the options are
        ' hidden and set: RadioButton1 if TextBox20 has text, RadioButton2 if it is empty.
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

' A normal run also reaches this label. Err.Number is then 0 and nothing happens.
Err_:
        If (Err.Number) Then
            If objDataReader IsNot Nothing AndAlso Not objDataReader.IsClosed Then objDataReader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' The date is written day/month/year without zero padding and appended to Error.log in
            ' the startup folder.
            System.IO.File.AppendAllText((Application.StartupPath & "\Error.log"), Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
        End If


    End Sub
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        numerofattura()   'mostra il numero della prossima fattura
        ' An empty grid still previews one page.
        If DataGridView1.Rows.Count = 0 Then
            NumPagine = 1
            NumeroRighe = 0
        Else
            NumeroRighe = DataGridView1.Rows.Count 'PER IL DOCUMENTO DI STAMPA
            ' 20 rows fit on a page, and the 0.01 keeps exact multiples from adding a blank page:
            ' 20 rows gives Int(1.99) = 1, 21 gives Int(2.04) = 2, 40 gives Int(2.99) = 2.
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
        End If
        If PrintPreviewDialog1 IsNot Nothing Then PrintPreviewDialog1.Dispose()
        PrintPreviewDialog1 = New PrintPreviewDialog()
        Me.PrintPreviewDialog1.Document = Me.PrintDocument1
        ' An empty printer name keeps the default printer.
        If My.Forms.Principale.TextBox8.Text <> "" Then
            PrintPreviewDialog1.Document.PrinterSettings.PrinterName = My.Forms.Principale.TextBox8.Text  'NomeStampante
        End If
        PrintPreviewDialog1.ShowDialog()
    End Sub
End Class
