' Builds and edits the lines of a receipt shown in DataGridView1. Choosing an internal code in
' ComboBox5 loads a description and unit price from the Materiale table into the entry fields.
' inserisciriga then copies the entry fields into a new grid row and computes the line amount, the
' taxable amount and the VAT-inclusive total. The ARTIVA flag and the ComboBox6 controls follow
' whether any row has a zero rate. The clearing routines reset the entry fields, the summary grids
' and the customer fields. Routines with an error handler show a message and append a line to
' Error.log in the startup folder.
Imports MySql.Data.MySqlClient
Imports System.IO
Imports Microsoft.Office.Interop

Partial Public Class zVisualRicevutaFiscale
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Every cell is written to the last row, which is the one just added. Price and discount get
    ''' ",00" only when their text has no comma: "12" becomes "12,00", while "12,5" is kept as it
    ''' is.
    ''' </summary>
    Private Sub inserisciriga()
        On Error GoTo ErrorHandler

        Dim COPIA

        DataGridView1.Rows.Add(1)

        Dim a() As String = Split(TextBox12.Text, ",")
        If UBound(a) = 1 Then
            COPIA = ""
        Else
            COPIA = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = TextBox12.Text & COPIA

        ' "Esente" stores rate 0 and sets ARTIVA to 1 at once, without waiting for
        ' controlloartiva. Only the rates 4, 10 and 20 are copied as text.
        If ComboBox3.Text = "Esente" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        End If
        If ComboBox3.Text = "4" Or ComboBox3.Text = "10" Or ComboBox3.Text = "20" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        End If

        Dim b() As String = Split(TextBox14.Text, ",")
        If UBound(b) = 1 Then
            COPIA = ""
        Else
            COPIA = ",00"
        End If
        ' Multiplying by 1 forces a numeric conversion, so an empty or non-numeric discount jumps
        ' to ErrorHandler. Because * binds tighter than &, the number becomes text again before
        ' the suffix is added.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = 1 * TextBox14.Text & COPIA

        ' Worked example: quantity 3 and price "12,00" give 36. A discount of "6,00" leaves 30 as
        ' the taxable amount. With rate 10 the total is 30 + 30 × 10 / 100 = 33.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value

        Dim imponibile As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = (imponibile) + ((imponibile) * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100))

        Exit Sub

ErrorHandler:

        'Display simple error message.
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
        File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description + vbNewLine)

    End Sub

    ''' <summary>
    ''' Clears the per-line entry fields, but ComboBox5 keeps its selected code.
    ''' </summary>
    Private Sub cancellariga()
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
        TextBox14.Text = ""
        ComboBox2.Text = ""
        ComboBox3.Text = ""
    End Sub

    ''' <summary>
    ''' Stops at the first row whose rate equals "0" and shows the zero-rate controls. If no row
    ''' matches, the last row's pass leaves ARTIVA at 0 and hides them. With an empty grid, nothing
    ''' is changed.
    ''' </summary>
    Private Sub controlloartiva()
        For index3 = 0 To DataGridView1.RowCount - 1
            If DataGridView1.Rows(index3).Cells(6).Value = "0" Then
                ARTIVA = 1
                ComboBox6.Enabled = False
                ComboBox6.Visible = True
                TextBox13.Visible = True
                Label17.Visible = True
                Label18.Visible = True
                Exit Sub
            Else
                ARTIVA = 0
                ComboBox6.Enabled = True
                ComboBox6.Visible = False
                TextBox13.Visible = False
                Label17.Visible = False
                Label18.Visible = False
            End If
        Next index3
    End Sub
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If MsgBox("Cancellare tutte le righe della Ricevuta Fiscale?", vbYesNo) = vbYes Then
            cancellafattura()
        End If
    End Sub
    ''' <summary>
    ''' Resets the first four rows of DataGridView2 and the first row of DataGridView3, so those
    ''' rows must exist. Otherwise the handler runs and TextBox23 and the customer fields are left
    ''' as they were.
    ''' </summary>
    Private Sub cancellafattura()

        On Error GoTo ErrorHandler

        DataGridView1.Rows.Clear()
        For index3 = 0 To 3
            DataGridView2.Rows(index3).Cells(0).Value = "0,00"
            DataGridView2.Rows(index3).Cells(2).Value = "0,00"
            DataGridView2.Rows(index3).Cells(3).Value = "0,00"
        Next index3
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"


        TextBox23.Text = ""

        cancelladaticliente()
        Exit Sub

ErrorHandler:
        'Display simple error message. 
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
        File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description + vbNewLine)
    End Sub

    Private Sub cancelladaticliente()
        ComboBox8.Text = ""
        TextBox8.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox7.Text = ""
        TextBox9.Text = ""
    End Sub

    ''' <summary>
    ''' Discarding every key press means the value can only be changed by picking from the list.
    ''' </summary>
    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        e.Handled = True 'Tasto premuto non visibile nella textbox
    End Sub

    ''' <summary>
    ''' Button6 is enabled only while Button3 and Button5 are both enabled.
    ''' </summary>
    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        If (Button3.Enabled = True And Button5.Enabled = True) = True Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A fresh dialog replaces PrintDialog1 on each click, so earlier selections on the
        ' previous instance are not reused.
        PrintDialog1 = New PrintDialog
        PrintDialog1.ShowDialog()
    End Sub

    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo ErrorHandler

        ' The shared connection is opened only if it is closed, and it is closed again on both
        ' exit paths, so it is not held between selections.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim strPrima As String = ComboBox5.Text

        Dim objCommand As MySqlCommand
        Dim objDataReader As MySqlDataReader
        Dim strSQL As String
        strSQL = "SELECT * FROM Materiale WHERE CodInterno=@CodInterno"
        objCommand = New MySqlCommand(strSQL, objConnection)
        ' The selected code is passed as a parameter rather than joined into the SQL text.
        objCommand.Parameters.AddWithValue("@CodInterno", strPrima)
        objDataReader = objCommand.ExecuteReader()
        objDataReader.Read()


        ' Columns are read by position, so the description and price depend on the column order of
        ' Materiale. If no row matches, Read returns False and this access raises an error, which
        ' goes to the handler.
        TextBox11.Text = objDataReader(1).ToString
        TextBox12.Text = objDataReader(5).ToString

        objDataReader.Close()


        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
ErrorHandler:
        ' The reader is still Nothing if the error came before ExecuteReader, hence the check
        ' before closing it.
        If objDataReader IsNot Nothing AndAlso Not objDataReader.IsClosed Then objDataReader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        'Display simple error message.
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
        File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description + vbNewLine)
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' The confirmation is shown once emettifattura returns.
        emettifattura()
        MsgBox("Ricevuta Fiscale modificata")
    End Sub

End Class
