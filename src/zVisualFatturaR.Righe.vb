' Manages the row entry of an invoice-editing form: it copies the entry fields into a new grid
' row, works out the row's taxable amount and total, and clears single rows or the whole invoice.
' Choosing an item code in ComboBox5 looks it up in the Materiale table over the shared connection
' and fills TextBox11 and TextBox12. ARTIVA records whether any row is VAT-exempt, and
' controlloartiva rescans the grid to show or hide the exemption controls. The longer routines
' catch errors, show a message box and append a line to Error.log in the startup folder.
Imports MySql.Data.MySqlClient
Imports System.IO
Partial Public Class zVisualFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to 1 once a row carries 0 VAT ("Esente") and to 0 by controlloartiva when the rows it
    ''' checks have none.
    ''' </summary>
    Private ARTIVA As Object
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox

    Private Sub inserisciriga()
        On Error GoTo 1
        ' The row is added before any conversion. If a later step raises, the handler takes the
        ' partly filled row out again.
        Dim righe As Integer = DataGridView1.Rows.Count
        DataGridView1.Rows.Add(1)

        'controllo se devo aggiungere la virgola 
        Dim Virg2 As Object
        ' Exactly one comma means the price already has decimals, so "12,5" is kept as is and "12"
        ' becomes "12,00"; text with two or more commas also gets ",00".
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            Virg2 = ""
        Else
            Virg2 = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = TextBox12.Text & Virg2

        'ARTIVA
        If ComboBox3.Text = "Esente" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        End If
        If ComboBox3.Text = "4" Or ComboBox3.Text = "10" Or ComboBox3.Text = "20" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        End If

        'controllo se devo aggingere la virgola 
        Dim Virg As Object
        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            Virg = ""
        Else
            Virg = ",00"
        End If
        ' Multiplying by 1 forces a numeric conversion, so a non-numeric discount raises here and
        ' the handler runs.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = 1 * TextBox14.Text & Virg
        'immissione imponibile
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        ' Total is cell 5 (cell 1 times cell 4) minus the discount, plus the VAT percent of that
        ' difference; e.g. 2 × 10 = 20, minus 5 gives 15, and at 10% VAT adds 1.5 for 16.5.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value) * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100
        Exit Sub
1:
        ' The count check keeps an existing row if the error came before Rows.Add had added
        ' anything.
        If DataGridView1.Rows.Count > righe Then DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.", vbOKOnly)
        ' Each error adds one line with day/month/year, hour:minute, error number, line and
        ' description.
        File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Resets the entry fields after a row is added; ComboBox5 keeps its selection.
    ''' </summary>
    Private Sub cancellariga()
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
        TextBox14.Text = ""
        ComboBox2.Text = ""
        ComboBox3.Text = ""
    End Sub

    Private Sub controlloartiva()
        ' Stops at the first row whose VAT compares equal to "0", leaving the exemption controls
        ' shown; otherwise the last row's branch hides them, and an empty grid changes nothing.
        For i = 0 To DataGridView1.RowCount - 1
            If DataGridView1.Rows(i).Cells(6).Value = "0" Then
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
        Next
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If MsgBox("Cancellare tutte le righe della fattura?", vbYesNo) = MsgBoxResult.Yes Then
            cancellafattura()
        End If
    End Sub
    Private Sub cancellafattura()
        On Error GoTo 1
        DataGridView1.Rows.Clear()
        Dim riga As Integer = 0
        ' Resets exactly rows 0 to 3 of DataGridView2; with fewer rows the missing index raises
        ' after the earlier rows were already reset.
        Do
            DataGridView2.Rows(riga).Cells(0).Value = "0,00"
            DataGridView2.Rows(riga).Cells(2).Value = "0,00"
            DataGridView2.Rows(riga).Cells(3).Value = "0,00"
            riga = riga + 1
        Loop Until riga = 4
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        TextBox23.Text = ""
        ' Customer fields are cleared only when all the totals above were reset without error.
        cancelladaticliente()
        Exit Sub
1:
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.", vbOKOnly)
        File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Exit Sub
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

    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        ' Swallowing every key stops typing, so ComboBox4 changes only through list selection.
        e.Handled = True
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' Button6 is enabled here only while Button3 and Button5 are both enabled at the moment
        ' the selection changes.
        If Button3.Enabled = True And Button5.Enabled = True Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A new dialog is created on each click, and its result is not used.
        PrintDialog1 = New PrintDialog()
        PrintDialog1.ShowDialog()
    End Sub

    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo 1
        ' The shared connection is opened when closed and closed at the end whatever its earlier
        ' state.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim ComboBox5Cod As String = ComboBox5.Text
        Dim strSQL As String
        strSQL = "SELECT * FROM Materiale WHERE CodEsterno=@CodEsterno"
        Dim objCommand As New MySqlCommand(strSQL, objConnection)
        objCommand.Parameters.AddWithValue("@CodEsterno", ComboBox5Cod)
        Dim objReader As MySqlDataReader = objCommand.ExecuteReader()

        ' The result of Read is not checked; with no matching code, reading Item raises and the
        ' handler closes the reader and connection. Columns 1 and 4 are taken by position.
        objReader.Read()
        TextBox11.Text = objReader.Item(1).ToString()
        TextBox12.Text = objReader.Item(4).ToString()

        objReader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
1:
        ' objReader is still Nothing when the error came before ExecuteReader, hence the null
        ' check.
        If objReader IsNot Nothing AndAlso Not objReader.IsClosed Then objReader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.", vbOKOnly)
        File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Exit Sub
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' The confirmation is shown as soon as emettifattura returns.
        emettifattura()
        MsgBox("Fattura modificata")
    End Sub
End Class
