' Fills two drop-down lists from the Misura and Pagamento tables, filters and checks the numeric
' text boxes for a document line, and turns the add-line buttons on or off as the fields change.
' Every TextChanged and SelectedIndexChanged handler repeats the same test for Button5, so its
' state always reflects all the fields, whichever one changed last. Clicking Button5 appends a
' grid row through inserisciriga and then aggiornatotali adds that row's amounts to the per-rate
' totals in DataGridView2 and the overall totals in DataGridView3. The shared objConnection is
' opened and closed inside each list-filling routine.
Imports System.Drawing.Printing
Imports System.IO
Imports System.Data.OleDb
Imports System.Data
Imports System
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices

Partial Public Class ModDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled with Pagamento names by riempiPagamento; a non-empty text here is one of the
    ''' conditions for enabling Button6 in Button5_Click.
    ''' </summary>
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    ''' <summary>
    ''' Filled with Misura names by riempiMisura; its text must be non-empty before Button5 is
    ''' enabled.
    ''' </summary>
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    ''' <summary>
    ''' Shown together with ComboBox6, Label17 and Label18 only when ComboBox3 reads "Esente".
    ''' </summary>
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    ''' <summary>
    ''' Enabled and disabled only by the field-change handlers below, never directly by the user.
    ''' </summary>
    Friend WithEvents Button5 As System.Windows.Forms.Button

    ''' <summary>
    ''' Rebuilds ComboBox2 from the Nome column of Misura, first counting the rows and then reading
    ''' exactly that many names.
    ''' </summary>
    Private Sub riempiMisura()
        On Error GoTo gestione
        ComboBox2.Items.Clear()

        ' The connection is opened only if closed, and closed again before returning, so it does
        ' not stay open between calls.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim sql As String
        ' With zero rows the list stays empty and the second query never runs.
        sql = "SELECT count(*) FROM Misura "

        Dim objDataComand As New OleDbCommand(sql, objConnection)
        Dim objDataReader As OleDbDataReader = objDataComand.ExecuteReader()

        objDataReader.Read()

        Dim numrecord As Integer
        numrecord = objDataReader.Item(0)


        ' The count reader is closed before the second command runs, because a connection can have
        ' only one open data reader at a time.
        objDataReader.Close()

        If numrecord > 0 Then


            sql = "SELECT Nome FROM Misura "
            Dim objDataComand2 As New OleDbCommand(sql, objConnection)
            Dim objDataReader2 As OleDbDataReader = objDataComand2.ExecuteReader()


            ' Reads exactly numrecord rows, so names added between the two queries are not picked
            ' up.
            For t = 0 To numrecord - 1
                objDataReader2.Read()
                ComboBox2.Items.Add(objDataReader2.Item(0))
            Next
            objDataReader2.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
' Any failure above lands here; the connection is closed first so later fills can reopen it.
gestione:
        If objConnection.State <> ConnectionState.Closed Then
            objConnection.Close()
        End If
        If Err.Number <> 0 Then

            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + _
                   vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends one line to Error.log in the startup folder; hour and minute are not
            ' zero-padded, so 9:05 is written as "9:5".
            File.AppendAllText(Application.StartupPath + "\Error.log", DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " + _
                               Err.Number().ToString + " Line:" + Err.Erl().ToString + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbCrLf)
            Exit Sub
        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Same steps as riempiMisura, but reads the Pagamento table into ComboBox4.
    ''' </summary>
    Private Sub riempiPagamento()
        On Error GoTo gestione
        ComboBox4.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim sql As String
        sql = "SELECT count(*) FROM Pagamento "

        Dim objDataComand As New OleDbCommand(sql, objConnection)
        Dim objDataReader As OleDbDataReader = objDataComand.ExecuteReader()

        objDataReader.Read()

        Dim numrecord As Integer
        numrecord = objDataReader.Item(0)


        objDataReader.Close()

        If numrecord > 0 Then


            sql = "SELECT Nome FROM Pagamento "
            Dim objDataComand2 As New OleDbCommand(sql, objConnection)
            Dim objDataReader2 As OleDbDataReader = objDataComand2.ExecuteReader()


            For t = 0 To numrecord - 1
                objDataReader2.Read()
                ComboBox4.Items.Add(objDataReader2.Item(0))
            Next
            objDataReader2.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
gestione:
        If objConnection.State <> ConnectionState.Closed Then
            objConnection.Close()
        End If
        If Err.Number <> 0 Then

            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + _
                   vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath + "\Error.log", DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " + _
                               Err.Number().ToString + " Line:" + Err.Erl().ToString + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbCrLf)
            Exit Sub
        Else
            Exit Sub
        End If

    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        ' Lets only digits, backspace (code 8) and the comma (code 44) through, so the comma is
        ' the only decimal separator that can be typed.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then
            TextBox10.Text = ""
        End If

        ' Splitting on commas finds more than one separator: "1,2,3" splits into three parts,
        ' UBound is 2, and the box is cleared.
        Dim d() As String = Split(TextBox10.Text, ",")
        Dim l As Integer = UBound(d)

        If l > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
        End If
    End Sub

    Private Sub TextBox10_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged
        On Error Resume Next

        ' With On Error Resume Next, a text that cannot be converted leaves the variable at 0 and
        ' the handler still reaches the test below. Under a culture using the comma as decimal
        ' separator, TextBox12 "2,50" and TextBox10 "3" give Imponibile 7.5.
        Dim Prezzo As Double = CDbl(TextBox14.Text * 1)
        Dim Imponibile As Double = CDbl(TextBox12.Text * 1 * TextBox10.Text)

        ' Button5 needs every listed field filled and Prezzo not above Imponibile: with Imponibile
        ' 7.5, a TextBox14 of "5" enables it and "8" disables it. And evaluates every operand, so
        ' no test is skipped.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Prezzo <= Imponibile Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If


    End Sub

    Private Sub TextBox11_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next


        Dim Prezzo As Double = CDbl(TextBox14.Text * 1)
        Dim Imponibile As Double = CDbl(TextBox12.Text * 1 * TextBox10.Text)

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Prezzo <= Imponibile Then
            Button5.Enabled = True

        Else
            Button5.Enabled = False
        End If


    End Sub

    Private Sub TextBox12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        If TextBox12.Text = "" Then
            ' An empty amount is set to the placeholder "0,00" on leaving, so the box never stays
            ' blank.
            TextBox12.Text = "0,00"
        End If

        Dim d() As String = Split(TextBox12.Text, ",")
        Dim l As Integer = UBound(d)

        If l > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    Private Sub TextBox12_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        ' Clearing the placeholder on click means typing starts from an empty box instead of
        ' appending to "0,00".
        If TextBox12.Text = "0,00" Then
            TextBox12.Text = ""
        End If
    End Sub

    Private Sub TextBox12_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next


        Dim Prezzo As Double = CDbl(TextBox14.Text * 1)
        If TextBox14.Text <> "" Then
            Prezzo = CDbl(TextBox14.Text)
        End If
        Dim Imponibile As Double = CDbl(TextBox12.Text * 1 * TextBox10.Text)

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Prezzo <= Imponibile Then
            Button5.Enabled = True

        Else
            Button5.Enabled = False

        End If

        ' Button4 depends only on an amount being present and a rate other than "Esente" being
        ' chosen, independent of the Button5 test.
        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "Esente" Then
            Button4.Enabled = True
        Else
            Button4.Enabled = False
        End If
    End Sub

    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        If TextBox14.Text = "" Then
            TextBox14.Text = "0,00"
        End If

        Dim d() As String = Split(TextBox14.Text, ",")
        Dim l As Integer = UBound(d)

        If l > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    Private Sub TextBox14_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then
            TextBox14.Text = ""
        End If
    End Sub

    Private Sub TextBox14_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next

        Dim Prezzo As Double = CDbl(TextBox14.Text * 1)
        Dim Imponibile As Double = CDbl(TextBox12.Text * 1 * TextBox10.Text)

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Prezzo <= Imponibile Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next


        Dim Prezzo As Double = CDbl(TextBox14.Text)
        Dim Imponibile As Double = CDbl(TextBox12.Text * 1 * TextBox10.Text)

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Prezzo <= Imponibile Then
            Button5.Enabled = True

        Else
            Button5.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Besides the Button5 test, this switches the exemption fields on or off and recomputes
    ''' Button4, because both depend on the chosen rate.
    ''' </summary>
    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next

        Dim Prezzo As Double = CDbl(TextBox14.Text)
        Dim Imponibile As Double = CDbl(TextBox12.Text * 1 * TextBox10.Text)

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Prezzo <= Imponibile Then
            Button5.Enabled = True

        Else
            Button5.Enabled = False

        End If


        ' "Esente" shows the exemption fields; any other rate hides them only when ARTIVA is 0,
        ' and otherwise leaves their visibility as it was.
        If ComboBox3.Text = "Esente" Then
            ComboBox6.Visible = True
            TextBox13.Visible = True
            Label17.Visible = True
            Label18.Visible = True
        ElseIf ARTIVA = 0 Then
            ComboBox6.Visible = False
            TextBox13.Visible = False
            Label17.Visible = False
            Label18.Visible = False
        End If

        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "Esente" Then
            Button4.Enabled = True
        Else
            Button4.Enabled = False
        End If

    End Sub


    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Button6 is enabled only when Button3 is already enabled and a payment is chosen in
        ' ComboBox4.
        If Button3.Enabled = True And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        ' The new line must be inserted before the totals are updated, because aggiornatotali
        ' takes its figures from the last grid row, and only when it did add one.
        Dim righe As Integer = DataGridView1.Rows.Count
        inserisciriga()
        If DataGridView1.Rows.Count > righe Then aggiornatotali()
    End Sub

    ''' <summary>
    ''' Adds the newest line (or the line riga) to the totals for its VAT rate in DataGridView2 and to the overall
    ''' totals in DataGridView3.
    ''' </summary>
    Private Sub aggiornatotali(Optional riga As Integer = -1)
        On Error GoTo gestione
        ' The line added last, or the line given (Modifica Riga passes the changed one).
        If riga < 0 Then riga = DataGridView1.Rows.Count - 1

        ' The rate is taken from ComboBox3 at call time, not from the grid row, so the line is
        ' added to whichever rate is selected then.
        Dim C As Integer
        Dim Element As Integer = 0
        ' Maps the rate text to the DataGridView2 row: "Esente" to 0, "4" to 1, "10" to 2, "20" to
        ' 3. Any other text leaves Element at 0, so the amounts go to the "Esente" row.
        Select Case ComboBox3.Text
            Case "Esente"
                Element = 0
                C = 0
            Case "4"
                Element = 1
                C = 4
            Case "10"
                Element = 2
                C = 10
            Case "20"
                Element = 3
                C = 20
        End Select


        ' With no row given this reads the last row of DataGridView1, so it must run after
        ' inserisciriga has appended the new line. If the order is swapped, the previous line is
        ' counted a second time.
        DataGridView2.Rows(Element).Cells(0).Value = (DataGridView2.Rows(Element).Cells(0).Value + DataGridView1.Rows(riga).Cells(5).Value) * 1
        ' Column 5 of the line goes into column 0 of the rate row, column 7 into column 2 and
        ' column 8 into column 3. Values are only added, never recomputed, so each line must be
        ' passed here exactly once.
        DataGridView2.Rows(Element).Cells(2).Value = DataGridView2.Rows(Element).Cells(2).Value + (DataGridView1.Rows(riga).Cells(7).Value) * 1
        DataGridView2.Rows(Element).Cells(3).Value = (DataGridView2.Rows(Element).Cells(3).Value + DataGridView1.Rows(riga).Cells(8).Value) * 1

        ' The same columns 7 and 8 also accumulate into the single overall row of DataGridView3,
        ' which therefore equals the sum of columns 2 and 3 across the rate rows.
        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(riga).Cells(7).Value) * 1
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(riga).Cells(8).Value) * 1


Exit Sub
gestione:
        ' Unlike the list fills, no connection is involved here, so the handler only reports and
        ' logs the error; totals already updated before the failure keep their new values.
        If Err.Number <> 0 Then

            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + _
                   vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath + "\Error.log", DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " + _
                               Err.Number().ToString + " Line:" + Err.Erl().ToString + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbCrLf)
            Exit Sub
        Else
            Exit Sub
        End If
    End Sub

End Class
