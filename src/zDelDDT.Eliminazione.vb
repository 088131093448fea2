' Lets a user delete a DDT (a document identified by number and year) from the MySQL database, and
' clear or edit the lines shown on the form. Lines built from the entry controls go into
' DataGridView1. DataGridView2 holds one totals row per VAT rate (row 0 exempt, then 4, 10 and
' 20), and DataGridView3 holds a single grand-total row; removing a line subtracts its amounts
' from both. After each removal controlloartiva resets ARTIVA and the visibility of the exemption
' controls. Deletion runs Button6_Click, then eliminafattura on the shared objConnection, which
' each database method opens if closed; on error, methods jump to errore, show a message and
' append to Error.log beside the executable.
Imports MySql.Data.MySqlClient
Imports System.Web
Imports System.IO
Imports System.ComponentModel
Imports System.Drawing.Printing

Partial Public Class zDelDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Emptied by cancellafattura whenever the whole document is cleared.
    ''' </summary>
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Builds one DataGridView1 line from the entry controls. Cell 5 is cell 1 times the price in
    ''' cell 4, cell 7 is the deduction, and cell 8 is the net amount plus VAT at the rate in cell
    ''' 6.
    ''' </summary>
    Private Sub inserisciriga()
        On Error GoTo errore
        ' The row is added before any cell is filled, so an error in a later step takes it out
        ' again at errore.
        Dim righe As Integer = DataGridView1.Rows.Count
        DataGridView1.Rows.Add(1)
        Dim virgolaDesc As Object
        ' Split on the comma: exactly one comma gives UBound 1 and the text is kept, otherwise
        ' ",00" is appended, so "12" becomes "12,00" while "12,5" stays as typed.
        If UBound(Split(TextBox12.Text, ",")) = 1 Then virgolaDesc = "" Else virgolaDesc = ",00"
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = TextBox12.Text & virgolaDesc

        ' An exempt line stores rate 0, not the text "Esente", and sets ARTIVA to 1 at once. Rate
        ' text other than the four listed values leaves cell 6 empty.
        If ComboBox3.Text = "Esente" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        End If
        If ComboBox3.Text = "4" Or ComboBox3.Text = "10" Or ComboBox3.Text = "20" Then DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text


        If UBound(Split(TextBox14.Text, ",")) = 1 Then virgolaDesc = "" Else virgolaDesc = ",00"
        ' Multiplying by 1 forces a numeric conversion of the deduction text, so non-numeric input
        ' raises an error here and the half-built row is removed at errore.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = 1 * TextBox14.Text & virgolaDesc
        ' Worked example: cell 1 = 2, price "10,00" gives 20; deduction 5 leaves 15; rate 10 gives
        ' 15 + 1.5 = 16.5, rounded to two decimals with halves going away from zero.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        Dim imponibile As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = Math.Round(imponibile + (imponibile * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100)), 2, MidpointRounding.AwayFromZero)

errore:
        If Err.Number <> 0 Then
            ' Only removes a row if one was added since righe was taken, so an error before
            ' Rows.Add deletes nothing.
            If DataGridView1.Rows.Count > righe Then DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim azione As String = Application.StartupPath & "\Error.log"
            ' Appends one line per error with date, time, error number, form name and description.
            File.AppendAllText(azione, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If

    End Sub
    ''' <summary>
    ''' Empties the entry fields for the next line; ComboBox5 and ComboBox6 keep their values.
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
    ''' Right-click asks to delete the current row, which is DataGridView1.CurrentRow and not
    ''' necessarily the row under the pointer.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        On Error GoTo errore
        If e.Button = Windows.Forms.MouseButtons.Right And DataGridView1.Rows.Count > 0 Then
            If MsgBox("Eliminare la riga selezionata? " & vbNewLine & "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Dim ps As Integer = 0
                Dim aliq As Integer
                ' Maps the rate text to the DataGridView2 row ps. A line stored by inserisciriga
                ' as exempt holds 0, matches no case, and keeps ps = 0, which is the exempt row
                ' anyway.
                Select Case DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
                    Case "Esente"
                        ps = 0 : aliq = 0
                    Case "4"
                        ps = 1 : aliq = 4
                    Case "10"
                        ps = 2 : aliq = 10
                    Case "20"
                        ps = 3 : aliq = 20
                End Select
                ' Amounts are subtracted before RemoveAt because they are read from the row being
                ' removed: the gross (cell 5), the deduction (cell 7) and the total (cell 8) for
                ' the rate row, and the deduction and total for the grand total.
                DataGridView2.Rows(ps).Cells(0).Value -= DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value
                DataGridView2.Rows(ps).Cells(2).Value -= DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
                DataGridView2.Rows(ps).Cells(3).Value -= DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value
                DataGridView3.Rows(0).Cells(0).Value -= DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
                DataGridView3.Rows(0).Cells(1).Value -= DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value
                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)
                ' When the last line goes, all totals are reset to the text "0,00" rather than
                ' left as subtraction remainders, and Button6 is disabled.
                If DataGridView1.Rows.Count = 0 Then
                    For contatore As Integer = 0 To 3
                        DataGridView2.Rows(contatore).Cells(0).Value = "0,00"
                        DataGridView2.Rows(contatore).Cells(2).Value = "0,00"
                        DataGridView2.Rows(contatore).Cells(3).Value = "0,00"
                    Next
                    DataGridView3.Rows(0).Cells(0).Value = "0,00"
                    DataGridView3.Rows(0).Cells(1).Value = "0,00"
                    Button6.Enabled = False
                End If
            End If
        End If
        ' Runs on every mouse-down, including left clicks and a No answer, so the exemption
        ' display is recomputed each time.
        controlloartiva()
errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim azione As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(azione, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If

    End Sub

    ''' <summary>
    ''' ARTIVA becomes 1 and the exempt fields are shown as soon as any line has a rate of 0.
    ''' Otherwise the state left is the one set for the last row checked, and an empty grid sets
    ''' ARTIVA to 0 and enables ComboBox6.
    ''' </summary>
    Private Sub controlloartiva()
        Dim riga As Integer
        If DataGridView1.RowCount = 0 Then ARTIVA = 0 : ComboBox6.Enabled = True
        For riga = 0 To DataGridView1.RowCount - 1
            ' Exit Sub on the first zero-rate row keeps later non-zero rows from resetting ARTIVA
            ' back to 0.
            If DataGridView1.Rows(riga).Cells(6).Value = "0" Then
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
        ' Clearing happens only after a Yes; nothing is deleted from the database.
        If MsgBox("Cancellare tutte le righe del DDT?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then cancellafattura()
    End Sub

    ''' <summary>
    ''' Empties the grid, the four rate rows, the grand total, TextBox23 and the customer fields. It
    ''' does not call controlloartiva, so ARTIVA and ComboBox6 keep their current state.
    ''' </summary>
    Private Sub cancellafattura()

        DataGridView1.Rows.Clear()

        For contatore = 0 To 3

            DataGridView2.Rows(contatore).Cells(0).Value = "0,00"
            DataGridView2.Rows(contatore).Cells(2).Value = "0,00"
            DataGridView2.Rows(contatore).Cells(3).Value = "0,00"

        Next

        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        TextBox23.Text = ""
        cancelladaticliente()
    End Sub
    Private Sub cancelladaticliente()
        TextBox20.Text = ""
        TextBox19.Text = ""
        TextBox21.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox7.Text = ""
        TextBox18.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
        TextBox22.Text = ""

    End Sub


    Private Sub ComboBox4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        ' Swallows every keystroke, so ComboBox4 can only change by picking from its list.
        e.Handled = True
    End Sub
    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' Button6 (delete DDT) becomes usable only when Button3 and Button5 are both enabled.
        If Button3.Enabled = True And Button5.Enabled = True Then Button6.Enabled = True Else Button6.Enabled = False
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Each click replaces PrintDialog1 with a new dialog, so earlier choices are not kept in
        ' it.
        PrintDialog1 = New PrintDialog()
        PrintDialog1.ShowDialog()
    End Sub
    ''' <summary>
    ''' Looks up Materiale by CodInterno equal to the ComboBox5 text and copies columns 1 and 3 into
    ''' the description and price boxes.
    ''' </summary>
    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo errore
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim objCmd As MySqlCommand
        Dim objReader As MySqlDataReader
        Dim NCat, sql2 As String
        NCat = ComboBox5.Text
        sql2 = "SELECT * " & _
               "FROM Materiale " & _
               "WHERE CodInterno=@codice"
        objCmd = New MySqlCommand(sql2, objConnection)
        objCmd.Parameters.AddWithValue("@codice", NCat)
        objReader = objCmd.ExecuteReader()
        ' If no row matches, Read returns False and reading a column raises an error, which goes
        ' to errore; the connection is closed there.
        objReader.Read()
        TextBox11.Text = objReader(1).ToString  'descrizione
        TextBox12.Text = objReader(3).ToString  'prezzo
        ' The reader is closed before the connection, since one open reader blocks further
        ' commands on it.
        objReader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
errore:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim azione As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(azione, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' On Yes the DDT is deleted and riempicombofatture is called; on either answer ComboBox7
        ' and Button6 are then disabled.
        If MsgBox("Eliminare il DDT N°" & ComboBox7.Text & " dell'anno " & ComboBox1.Text & " ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            eliminafattura()
            riempicombofatture()
        End If
        ComboBox7.Enabled = False
        Button6.Enabled = False
    End Sub

    ''' <summary>
    ''' Deletes the DDT picked by number (ComboBox7) and year (ComboBox1), together with its content
    ''' rows and matching Table02 rows, then logs the action to Operazioni.
    ''' </summary>
    Private Sub eliminafattura()
        On Error GoTo errore
        Dim objCmd As New MySqlCommand
        Dim NCat, sql As String
        Dim objReader As MySqlDataReader
        Dim anno, mese, giorno, contarighe As Integer
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCmd.Connection = objConnection
        Dim dato As Date = Date.Now.Date
        giorno = dato.Day
        mese = dato.Month
        anno = dato.Year



        ' The count is checked first so a number/year with no match shows "Nessun dato da
        ' eliminare" instead of failing when the ID is read.
        sql = "SELECT count(*) FROM DDT WHERE Numero=@numero AND Anno=@anno"
        objCmd = New MySqlCommand(sql, objConnection)
        objCmd.Parameters.AddWithValue("@numero", ComboBox7.Text)
        objCmd.Parameters.AddWithValue("@anno", ComboBox1.Text)
        objReader = objCmd.ExecuteReader()
        objReader.Read()
        Dim cont As Object = objReader(0)
        objReader.Close()

        If cont > 0 Then

            ' If more than one row matches, only the first ID read is used.
            sql = "SELECT ID FROM DDT WHERE Numero=@numero AND Anno=@anno"
            objCmd = New MySqlCommand(sql, objConnection)
            objCmd.Parameters.AddWithValue("@numero", ComboBox7.Text)
            objCmd.Parameters.AddWithValue("@anno", ComboBox1.Text)
            objReader = objCmd.ExecuteReader()
            objReader.Read()
            Dim idnumberDDT As Integer = objReader(0)
            objReader.Close()

            'cancello il ddt da ContenutoDDT, da DDT e da Table02
            sql = "DELETE FROM ContenutoDDT WHERE Fattura=" & idnumberDDT & ""
            Dim objCmd1 As New MySqlCommand(sql, objConnection)
            ' ExecuteScalar only serves to run the DELETE; it returns no row, so the adapter
            ' variable holds nothing useful.
            Dim MyDataReader1 As MySqlDataAdapter = objCmd1.ExecuteScalar()

            sql = "DELETE FROM DDT WHERE ID=" & idnumberDDT & ""
            Dim objCmd2 As New MySqlCommand(sql, objConnection)
            Dim MyDataReader2 As MySqlDataAdapter = objCmd2.ExecuteScalar()

            ' Table02 is deleted from only when the count shows matching rows.
            sql = "SELECT count(CampoA2) FROM Table02 WHERE CampoA1='" & idnumberDDT & "'"
            objCmd = New MySqlCommand(sql, objConnection)
            objReader = objCmd.ExecuteReader()
            objReader.Read()
            contarighe = objReader(0)
            objReader.Close()
            If contarighe > 0 Then
                sql = "DELETE FROM Table02 WHERE CampoA1='" & idnumberDDT & "'"
                Dim objCmd4 As New MySqlCommand(sql, objConnection)
                Dim MyDataReader4 As MySqlDataAdapter = objCmd4.ExecuteScalar()
            End If
            If objConnection.State = ConnectionState.Open Then objConnection.Close()

            ' The connection closed just above is reopened for the log insert.
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            NCat = Principale.TextBox6.Text
            sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@data,@ora,@testo,@utente);"

            Dim objCmd3 As New MySqlCommand(sql, objConnection)
            objCmd3.Parameters.AddWithValue("@data", Principale.DataMySql(Now.Date, "D"))
            ' The time is built without zero padding, so 9:05:03 is written as 9:5:3 after the
            ' date.
            objCmd3.Parameters.AddWithValue("@ora", Principale.DataMySql(Now.Date, "D") & _
            " " & _
            DateAndTime.Now.Hour & ":" & _
            DateAndTime.Now.Minute & ":" & _
            DateAndTime.Now.Second)
            ' The log text names the number and the year from ComboBox1; the user comes from
            ' Principale.TextBox6.
            objCmd3.Parameters.AddWithValue("@testo", "Eliminata la Fattura N°" & ComboBox7.Text & " del " & ComboBox1.Text)
            objCmd3.Parameters.AddWithValue("@utente", NCat)
            Dim MyDataReader3 As MySqlDataAdapter = objCmd3.ExecuteScalar()


            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("DDT eliminato")
        Else
            MsgBox("Nessun dato da eliminare", MsgBoxStyle.Exclamation)
        End If
errore:
        If Err.Number <> 0 Then
            ' Str adds a leading space before a positive error number in the message.
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim azione As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(azione, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If

    End Sub

End Class
