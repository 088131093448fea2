' Manages the line items of a quote form. Values typed or chosen in the entry controls go through
' inserisciriga, which appends a row to DataGridView1 and computes its totals. cancellariga clears
' those controls, and controlloartiva scans the rows for a zero VAT rate to set ARTIVA and show or
' hide the exemption controls. Picking a code in ComboBox5 fills the description and price fields
' from the Materiale table through the shared objConnection. inserisciriga, cancellafattura and
' the ComboBox5 handler use On Error GoTo: they reach the errore label on both normal and failing
' paths, and they log only when Err.Number is nonzero.
Imports MySql.Data.MySqlClient
Imports Microsoft.Office.Interop
Imports System.IO
Partial Public Class zVisualPreventivo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Cleared by cancellafattura together with the rows and the summary grids.
    ''' </summary>
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox

    Private Sub inserisciriga()
        On Error GoTo errore
        ' The count from before the add lets the error handler remove the new row only if it was
        ' actually created.
        Dim nprima As Integer = DataGridView1.Rows.Count
        DataGridView1.Rows.Add(1)
        'Imposta i valori del nuovo record di fattura attivando la visualizzazione del test con la ,00
        Dim valoreprovv
        ' Split returns two parts only when the text has exactly one comma, so "10,50" is kept and
        ' "10" becomes "10,00". Text with two or more commas also gets the suffix.
        If UBound(Split(TextBox12.Text, ",", , CompareMethod.Binary)) = 1 Then
            valoreprovv = ""
        Else
            valoreprovv = ",00"
        End If

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = TextBox12.Text & valoreprovv
        ' Esente forces a zero rate in cell 6 and sets ARTIVA. A rate that is neither Esente nor
        ' one of FIVA1 to FIVA4 leaves cell 6 unset.
        If ComboBox3.Text = "Esente" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        End If

        If ComboBox3.Text = CStr(FIVA1) Or ComboBox3.Text = CStr(FIVA2) Or ComboBox3.Text = CStr(FIVA3) Or ComboBox3.Text = CStr(FIVA4) Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        End If

        If UBound(Split(TextBox14.Text, ",", , CompareMethod.Binary)) = 1 Then
            valoreprovv = ""
        Else
            valoreprovv = ",00"
        End If

        ' Multiplication binds tighter than &, so the discount is converted to a number first and
        ' the suffix is then added to its text. A non-numeric discount raises an error that the
        ' handler below catches.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = 1 * TextBox14.Text & valoreprovv
        ' Quantity (cell 1) times price (cell 4) gives the net amount. The discount is then taken
        ' off, and the VAT percent in cell 6 is added on. For example, 2 × "10,00" = 20, minus 5 =
        ' 15, plus 22% = 18,3. This reading of "10,00" as ten holds only under a culture whose
        ' decimal separator is the comma.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        Dim apprprv As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = apprprv + apprprv * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100)

' Normal flow also passes through here, but with Err.Number at 0 nothing runs.
errore:
        If Err.Number <> 0 Then
            ' Drops the half-filled row so the grid keeps only complete items.
            If DataGridView1.Rows.Count > nprima Then DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
            ' Scrive sul file degli errori
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & ControlChars.CrLf & _
       "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", (DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString) & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & _
           " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else

        End If
    End Sub
    ''' <summary>
    ''' Resets the entry fields before the next row; ComboBox5 keeps its last code.
    ''' </summary>
    Private Sub cancellariga()
        ' cancellazione delll riga
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
        TextBox14.Text = ""
        ComboBox2.Text = ""
        ComboBox3.Text = ""

    End Sub

    Private Sub controlloartiva()
        For x As Integer = 0 To DataGridView1.RowCount - 1
            ' The first row with a zero rate wins: the exemption controls are shown and the scan
            ' stops.
            If DataGridView1.Rows(x).Cells(6).Value = "0" Then
                ARTIVA = 1
                ComboBox6.Enabled = False
                ComboBox6.Visible = True
                TextBox13.Visible = True
                Label17.Visible = True
                Label18.Visible = True
                Exit Sub
            End If
            ' This reset runs inside the loop for every nonzero row, so the final state reflects
            ' the whole grid. With no rows the loop body never runs and the previous state stays.
            ARTIVA = 0
            ComboBox6.Enabled = True
            ComboBox6.Visible = False
            TextBox13.Visible = False
            Label17.Visible = False
            Label18.Visible = False
        Next
    End Sub

    Private Sub Button8_Click(sender As System.Object, e As System.EventArgs) Handles Button8.Click
        If MsgBox("Cancellare tutte le righe del preventivo?", vbYesNo) = vbYes Then
            cancellafattura()

        End If
    End Sub

    Private Sub cancellafattura()

        On Error GoTo errore
        DataGridView1.Rows.Clear()
        ' This assumes DataGridView2 has at least four rows. With fewer, the error jumps to the
        ' handler and skips the remaining resets and cancelladaticliente.
        For x As Integer = 0 To 3
            DataGridView2.Rows(x).Cells(0).Value = "0,00"
            DataGridView2.Rows(x).Cells(2).Value = "0,00"
            DataGridView2.Rows(x).Cells(3).Value = "0,00"
        Next
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        TextBox23.Text = ""
        cancelladaticliente()

errore:

        If Err.Number <> 0 Then
            ' Scrive sul file degli errori
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & ControlChars.CrLf & _
       "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", (DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString) & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & _
           " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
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

    Private Sub ComboBox4_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        ' Swallowing every key press means a value can only be chosen from the list.
        e.Handled = True
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' Button6 becomes usable only while both Button3 and Button5 are enabled.
        If Button3.Enabled = True And Button5.Enabled = True Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        PrintDialog1 = New PrintDialog
        ' The dialog's result is not used.
        PrintDialog1.ShowDialog()
    End Sub

    Private Sub ComboBox5_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo errore
        ' The connection is opened only when closed but is closed at the end in every case.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim comandoliscriz As MySqlCommand
        Dim Readliscriz As MySqlDataReader
        Dim sqlliscriz As String
        Dim provvstringa As String
        provvstringa = ComboBox5.Text
        sqlliscriz = "SELECT * FROM Materiale WHERE CodInterno=@CodInterno"
        comandoliscriz = New MySqlCommand(sqlliscriz, objConnection)
        comandoliscriz.Parameters.AddWithValue("@CodInterno", provvstringa)
        Readliscriz = comandoliscriz.ExecuteReader
        ' Read's return value is not checked. When no record matches, the Item access fails and
        ' the handler closes the reader and the connection.
        Readliscriz.Read()
        ' Column 1 and column 5 of the record fill TextBox11 and TextBox12, which inserisciriga
        ' copies into cells 3 and 4.
        TextBox11.Text = Readliscriz.Item(1).ToString
        TextBox12.Text = Readliscriz.Item(5).ToString
        Readliscriz.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
errore:

        If Err.Number <> 0 Then
            If Readliscriz IsNot Nothing AndAlso Not Readliscriz.IsClosed Then Readliscriz.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            ' Scrive sul file degli errori
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & ControlChars.CrLf & _
       "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", (DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString) & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & _
           " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else

        End If
    End Sub

    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles Button6.Click
        ' The confirmation message is shown after emettifattura returns, whatever it did.
        emettifattura()
        MsgBox("Preventivi modificata")
    End Sub

End Class
