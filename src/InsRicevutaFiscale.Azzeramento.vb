' Clears and issues a fiscal receipt on this form and checks the stock and company data it depends
' on. controlloartiva reads the rows of DataGridView1 and switches the VAT-related controls on or
' off. cancellatutto empties the item grid, resets the totals grids and calls cancelladaticliente
' to blank the customer fields. Button6_Click runs the issue sequence and ends with that same
' reset. The database handlers share objConnection, opening it only when it is closed and closing
' it again on both the normal path and the error path.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.IO

Partial Public Class InsRicevutaFiscale
    Inherits System.Windows.Forms.Form

#Region " Declarations "
    Dim Immediata As Integer
#End Region

#Region "subs"

    ''' <summary>
    ''' Stops at the first row whose column 6 holds "0", leaving ARTIVA = 1 and the extra controls
    ''' shown. If no row matches, the last row checked leaves ARTIVA = 0. With an empty grid nothing
    ''' changes.
    ''' </summary>
    Private Sub controlloartiva()
        For i As Integer = 0 To DataGridView1.RowCount - 1
            If DataGridView1.Rows(i).Cells(6).Value = "0" Then
                ARTIVA = 1
                ComboBox6.Enabled = False
                ComboBox6.Visible = True
                TextBox13.Visible = True
                Label17.Visible = True
                Label18.Visible = True
                Exit For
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
        If MsgBox("Cancellare tutte le righe della Ricevuta Fiscale?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Call cancellatutto()
        End If
    End Sub

    Private Sub cancellatutto()
        DataGridView1.Rows.Clear()
        ' Assumes DataGridView2 has at least four rows. Columns 0, 2 and 3 are reset using the
        ' comma-decimal text the grids display.
        For i As Integer = 0 To 3
            DataGridView2.Rows(i).Cells(0).Value = "0,00"
            DataGridView2.Rows(i).Cells(2).Value = "0,00"
            DataGridView2.Rows(i).Cells(3).Value = "0,00"
        Next
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        ' Customer fields are cleared with the items, so the next receipt starts blank.
        Call cancelladaticliente()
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
        TextBox7.Text = ""
        TextBox18.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
    End Sub

    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        ' Marking every keystroke handled blocks typing, so the value can only come from the list.
        e.Handled = True
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' Issuing is enabled only while Button3 and Button5 are both enabled.
        If Button3.Enabled = True And Button5.Enabled = True Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        PrintDialog1 = New System.Windows.Forms.PrintDialog
        PrintDialog1.ShowDialog()
    End Sub

    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo Gestione_Errore
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim strquery As String
        Dim schoice As String
        schoice = ComboBox5.Text
        ' The positional "?" placeholder is filled by the single parameter added below.
        strquery = "SELECT * FROM Materiale WHERE CodInterno=?"
        Dim cmd As New OleDbCommand(strquery, objConnection)
        cmd.Parameters.AddWithValue("?", schoice)
        Dim r As OleDbDataReader = cmd.ExecuteReader()
        ' Only the first matching row is used. If nothing matches, reading r(1) raises an error
        ' that the handler below catches.
        r.Read()
        ' Column index 1 goes to TextBox11 and index 3 to TextBox12, by position rather than by
        ' name.
        TextBox11.Text = r(1).ToString
        TextBox12.Text = r(3).ToString
        r.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
' The normal path also falls through this label, but there Err.Number is 0, so nothing is
' reported.
Gestione_Errore:
        If Err.Number <> 0 Then
            If r IsNot Nothing AndAlso Not r.IsClosed Then r.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString() & " in Form " & Me.Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends one line per error to Error.log in the startup folder, with date, time,
            ' error number, line and description.
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Immediata = 1
        ' And binds tighter than Or, so the customer test passes if TextBox20 is filled or both
        ' TextBox19 and TextBox21 are filled. For example, TextBox20 empty with TextBox19 "x" and
        ' TextBox21 "y" passes. A non-empty item grid and a ComboBox4 value are also required.
        If DataGridView1.RowCount > 0 And (TextBox20.Text <> "" Or TextBox19.Text <> "" And TextBox21.Text <> "") And ComboBox4.Text <> "" Then
            Call emettifattura()
            MsgBox("Rivevuta Fiscale emessa")
            Call richiedistampa()
            ' The form is cleared only after printing, so the print request still sees the receipt
            ' data. The customer list and receipt number are then refreshed for the next receipt.
            Call cancellatutto()
            Call riempicomboclienti()
            Call numerofattura()

        Else
            MsgBox("Dati insufficienti per emettere la Rivevuta Fiscale!!!", MsgBoxStyle.Critical)
        End If
    End Sub

    Private Sub controlloDS()
        On Error GoTo Gestione_Errore
        Dim cmd As OleDbCommand
        Dim r As OleDbDataReader
        Dim comm As New OleDbCommand
        Dim valore
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        comm.Connection = objConnection
        Dim xquery
        xquery = "SELECT count(*) FROM DatiFatture"
        cmd = New OleDbCommand(xquery, objConnection)
        r = cmd.ExecuteReader
        r.Read()
        valore = r(0)
        r.Close()
        ' An empty DatiFatture table means no company header exists, so the form closes whether or
        ' not the user chooses to enter the data now.
        If valore = 0 Then
            If MsgBox("ATTENZIONE!!!" & vbCr & "Prima di poter Emettere Ricevute Fiscali è necessario" & vbCr & "inserire i Dati Socetari per l'intestazione" & vbCr & vbCr & "Si vuole Inserire i Dati Socetari ora?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' DatiFatt opens as an MDI child of Principale before this form closes.
                My.Forms.DatiFatt.MdiParent = My.Forms.Principale
                My.Forms.DatiFatt.Show()
                Me.Close()
            Else
                Me.Close()
            End If
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

Gestione_Errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString() & " in Form " & Me.Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub

#End Region

End Class
