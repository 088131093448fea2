' Clears and resets the invoice-entry form, checks items' VAT state and company data, and looks up
' materials by external code through the shared OleDb connection. The Button8 and Button6 handlers
' drive the clearing: Button6 saves the invoice through emettifattura, and only if that succeeds
' does it print, clear with cancellatutto, reload customers and renumber. The two database
' handlers open the connection only if it is closed and close it after use, sending any runtime
' error to a common handler that shows a message and appends a line to Error.log.
Imports System.Drawing.Printing
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class InsFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to 1 by Button6_Click before emettifattura; the save continues only if it is no longer 1
    ''' afterwards.
    ''' </summary>
    Private Immediata As Integer

    ''' <summary>
    ''' Sets ARTIVA to 1 and shows the VAT combo, textbox and labels as soon as a row has "0" in
    ''' column 6; otherwise the last row checked leaves ARTIVA at 0 with those controls hidden. An
    ''' empty grid changes nothing.
    ''' </summary>
    Private Sub controlloartiva()
        Dim ric As Integer = 0
        While (ric <= DataGridView1.RowCount - 1)
            If DataGridView1.Rows(ric).Cells(6).Value = "0" Then
                ARTIVA = 1
                ComboBox6.Enabled = False
                ComboBox6.Visible = True
                TextBox13.Visible = True
                Label17.Visible = True
                Label18.Visible = True
                Exit While
            Else
                ARTIVA = 0
                ComboBox6.Enabled = True
                ComboBox6.Visible = False
                TextBox13.Visible = False
                Label17.Visible = False
                Label18.Visible = False
            End If
            ric += 1
        End While
    End Sub
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Dim Risp As Integer = MsgBox("Cancellare tutte le righe della fattura?", vbYesNo)
        If Risp = vbYes Then
            ' The invoice number is refreshed before the rows are cleared.
            numerofattura()
            cancellatutto()
        End If
    End Sub
    Private Sub cancellatutto()

        DataGridView1.Rows.Clear()
        Dim conta As Integer
        conta = 0
        ' Rows 0 to 3 of DataGridView2 must already exist, or indexing throws; each row's columns
        ' 0, 2 and 3 are reset to the comma-decimal zero "0,00".
        While (conta <= 3)
            DataGridView2.Rows(conta).Cells(0).Value = "0,00"
            DataGridView2.Rows(conta).Cells(2).Value = "0,00"
            DataGridView2.Rows(conta).Cells(3).Value = "0,00"
            conta = conta + 1
        End While
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"

        cancelladaticliente()
        Button10.Visible = False
    End Sub
    Private Sub cancelladaticliente()
        TextBox20.Text = ""
        TextBox19.Text = ""
        TextBox21.Text = ""
        TextBox3.Text = ""
        TextBox22.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox18.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
    End Sub
    ''' <summary>
    ''' Swallowing every keystroke means ComboBox4 can change only by picking an item from its list.
    ''' </summary>
    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        e.Handled = True
    End Sub
    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' Button6 (save) is enabled only when Button3 and Button5 are both enabled at the moment
        ' the selection changes.
        If Button3.Enabled = True And Button5.Enabled = True Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        PrintDialog1 = New PrintDialog()
        PrintDialog1.ShowDialog()
    End Sub
    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo err_err
        Dim objCmdSelect As System.Data.OleDb.OleDbCommand
        Dim objDR As System.Data.OleDb.OleDbDataReader
        Dim strSQL As String
        Dim CodArco As String = ComboBox5.Text

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        strSQL = "SELECT * FROM Materiale WHERE CodEsterno=?"
        objCmdSelect = New System.Data.OleDb.OleDbCommand(strSQL, objConnection)
        ' The code is passed as a positional OleDb parameter, so its text is never spliced into
        ' the SQL.
        objCmdSelect.Parameters.AddWithValue("?", CodArco)
        objDR = objCmdSelect.ExecuteReader()
        ' Only the first matching row is used; with no match both textboxes keep their earlier
        ' values.
        If objDR.Read() Then
            TextBox11.Text = objDR(1).ToString
            TextBox12.Text = objDR(4).ToString
        End If
        objDR.Close()

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

' Normal flow also reaches this label, but with Err.Number at 0 nothing is reported.
err_err:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim PercorsoFile As String = Application.StartupPath & "\Error.log"
            ' Each entry is one line such as "5/3/2024 Ora:9:7 - Error Number: ...", with day,
            ' month, hour and minute unpadded.
            System.IO.File.AppendAllText(PercorsoFile, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Immediata = 1
        ' And binds tighter than Or, so a customer is accepted if TextBox20 is filled, or if both
        ' TextBox19 and TextBox21 are filled. At least one grid row and a ComboBox4 value are also
        ' required.
        If DataGridView1.RowCount > 0 And (TextBox20.Text <> "" Or TextBox19.Text <> "" And TextBox21.Text <> "") And ComboBox4.Text <> "" Then
            emettifattura()
            ' If emettifattura left Immediata at 1, the success message, printing and clearing are
            ' skipped.
            If Immediata = 1 Then Exit Sub
            MsgBox("Fattura registrata")
            richiedistampa()
            cancellatutto()
            riempicomboclienti()
            numerofattura()
        Else
            MsgBox("Dati insufficienti per registrare la Fattura!!!", vbCritical)
        End If

    End Sub
    Private Sub controlloDS()
        On Error GoTo err_err
        Dim objCmd As New System.Data.OleDb.OleDbCommand()
        Dim objDR As System.Data.OleDb.OleDbDataReader
        Dim objCmdSelect As System.Data.OleDb.OleDbCommand
        Dim strSQL As Object

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        objCmd.Connection = objConnection

        ' The count tells whether any company header data has been entered yet.
        strSQL = "SELECT count(*) FROM DatiFatture"
        objCmdSelect = New System.Data.OleDb.OleDbCommand(strSQL, objConnection)
        objDR = objCmdSelect.ExecuteReader()
        objDR.Read()
        Dim Controllo As Object = objDR(0)
        objDR.Close()
        ' When no header exists, the form always closes; if the user answers Yes, the DatiFatt
        ' form is first opened as an MDI child of Principale.
        If Controllo = 0 Then
            Dim risp As Integer = MsgBox("ATTENZIONE!!!" & vbCr & "Prima di poter Registrare Fatture è necessario" & vbCr & "inserire i Dati Socetari per l'intestazione" & vbCr & vbCr & "Si vuole Inserire i Dati Socetari ora?", vbYesNo)
            If risp = vbYes Then
                DatiFatt.MdiParent = Principale
                DatiFatt.Show()
                Me.Close()
            Else
                Me.Close()
            End If
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close
err_err:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim PercorsoFile As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(PercorsoFile, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub
End Class
