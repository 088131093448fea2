' Manages the order's line grid and the form state around it. Picking a material code in ComboBox5
' loads that material's text and price from the Materiale table into the entry boxes.
' inserisciriga turns those boxes into a new DataGridView1 row and computes its total, and
' controlloartiva rescans the rows to set ARTIVA and show or hide the VAT-exemption controls.
' cancellafattura resets the line grid, the summary grids and the customer fields. Most routines
' share one error style: On Error jumps to a label that shows a message and appends a dated line
' to Error.log next to the executable.
Imports MySql.Data.MySqlClient
Imports System.IO
Partial Public Class zVisualOrdinazione
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Builds one grid row from the entry controls. Column 5 is quantity times price, column 7 is
    ''' subtracted from it, and column 8 adds VAT on the difference. Example: quantity 2, price
    ''' "10,00", column 7 "5,00" and VAT 10 give 20, then 15, then 15 + 1.5 = 16.5.
    ''' </summary>
    Private Sub inserisciriga()
        On Error GoTo Err_Renamed
        ' The row count is saved before adding so the error handler can tell whether the
        ' half-filled row must be removed.
        Dim righe As Integer = DataGridView1.Rows.Count
        DataGridView1.Rows.Add(1)
        Dim intera
        ' Exactly one comma means the price already has decimals. Otherwise ",00" is appended, so
        ' "12" becomes "12,00" while "12,5" is kept as is.
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            intera = ""
        Else
            intera = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = TextBox12.Text & intera
        ' Only "Esente", "4", "10" and "20" set column 6. Exemption also flags ARTIVA and locks
        ' ComboBox6.
        If ComboBox3.Text = "Esente" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        End If
        If ComboBox3.Text = "4" Or ComboBox3.Text = "10" Or ComboBox3.Text = "20" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        End If
        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            intera = ""
        Else
            intera = ",00"
        End If
        ' Multiplication binds tighter than &, so the text is converted to a number first and the
        ' suffix is appended afterwards.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = 1 * TextBox14.Text & intera

        ' Cells are multiplied by late-bound conversion. Strings such as "10,00" convert as
        ' numbers only under a culture whose decimal separator is the comma.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        Dim sconto As Double
        sconto = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = sconto + (sconto * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100))
Err_Renamed:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            ' The failed row is dropped only if Rows.Add succeeded, so the grid is never left with
            ' a partial line.
            If DataGridView1.Rows.Count > righe Then DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
        Else

        End If
    End Sub

    Private Sub cancellariga()

        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
        TextBox14.Text = ""
        ComboBox2.Text = ""
        ComboBox3.Text = ""
    End Sub
    ''' <summary>
    ''' The first row whose VAT cell equals "0" sets ARTIVA to 1, shows the exemption controls and
    ''' stops the scan. Each other row sets the opposite state, so the result reflects whether any
    ''' row is exempt. An empty grid changes nothing.
    ''' </summary>
    Private Sub controlloartiva()
        Dim i As Integer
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
        If MsgBox("Cancellare tutte le righe dell'ordinazione?", vbYesNo) = vbYes Then
            cancellafattura()
        End If
    End Sub
    ''' <summary>
    ''' Clears all lines and resets the totals grids to "0,00". DataGridView2 must hold at least
    ''' four rows; otherwise the error jumps to the handler and the customer fields are not cleared.
    ''' </summary>
    Private Sub cancellafattura()
        On Error GoTo Err_Renamed
        DataGridView1.Rows.Clear()
        Dim i As Integer
        For i = 0 To 3
            DataGridView2.Rows(i).Cells(0).Value = "0,00"
            DataGridView2.Rows(i).Cells(2).Value = "0,00"
            DataGridView2.Rows(i).Cells(3).Value = "0,00"
        Next
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        TextBox23.Text = ""


        cancelladaticliente()

Err_Renamed:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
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
        ' Swallowing every keystroke means the value can change only by choosing from the list.
        e.Handled = True
    End Sub
    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' Button6 is enabled only while both Button3 and Button5 are enabled.
        If Button3.Enabled And Button5.Enabled Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A new dialog replaces the PrintDialog1 field on each click.
        PrintDialog1 = New PrintDialog()
        PrintDialog1.ShowDialog()

    End Sub
    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo Err_Renamed

        ' objConnection is shared with the rest of the form, so it is opened only if closed and
        ' closed again after the read.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim mySQL As String
        'verifico che non ci siano errori nella query
        Dim preposto As String = ComboBox5.Text
        mySQL = "SELECT * FROM Materiale WHERE CodInterno=@CodInterno"
        Dim objCommand As New MySqlCommand(mySQL, objConnection)
        ' The code is bound as a parameter rather than spliced into the SQL text.
        objCommand.Parameters.AddWithValue("@CodInterno", preposto)
        Dim objReader As MySqlDataReader = Nothing

        objReader = objCommand.ExecuteReader()
        ' If no material matches, Read returns False and the Item access raises an error. The
        ' handler then closes the reader and the connection.
        objReader.Read()
        TextBox11.Text = objReader.Item(1).ToString()
        ' Column 5 becomes the price that inserisciriga later copies into grid column 4.
        TextBox12.Text = objReader.Item(5).ToString()
        objReader.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

Err_Renamed:
        If Err.Number <> 0 Then
            If objReader IsNot Nothing AndAlso Not objReader.IsClosed Then objReader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        emettifattura()
        ' The message is shown only after emettifattura returns.
        MsgBox("Ordinazione modificata")
    End Sub
End Class
