' Manages an order-entry form: it resets the order grids and customer fields, looks up a material
' by its internal code, and saves an order. Button6 runs the save, print, reset, refill and
' renumber steps in a fixed order. Every database step shares the form-level objConnection. It
' opens the connection only when it is closed and closes it afterwards, even from the On Error
' handlers. Those handlers show a message and append the error details to Error.log in the startup
' folder. controlloDS closes the form when DatiOrdinazione has no rows.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports System.drawing
Imports System.windows.forms
Imports Microsoft.Office.Interop
Partial Public Class InsOrdinazione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Needs at least four rows in DataGridView2 and one row in DataGridView3, or the fixed indexes
    ''' raise an error.
    ''' </summary>
    Private Sub cancellatutto()
        DataGridView1.Rows.Clear()
        For a = 0 To 3
            ' The reset values are comma-decimal strings such as "0,00", not numbers, so later
            ' code reads them as text.
            DataGridView2.Rows.Item(a).Cells.Item(0).Value = "0,00"
            DataGridView2.Rows.Item(a).Cells.Item(2).Value = "0,00"
            DataGridView2.Rows.Item(a).Cells.Item(3).Value = "0,00"
        Next
        DataGridView3.Rows.Item(0).Cells.Item(0).Value = "0,00"
        DataGridView3.Rows.Item(0).Cells.Item(1).Value = "0,00"
        ' Also clears the customer text boxes and hides Button10, so the form is ready for a new
        ' order.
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

    Private Sub ComboBox4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        ' Marking every key as handled stops typing, so ComboBox4 can only change by picking from
        ' its list.
        e.Handled = True
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' Button6 is checked only when ComboBox4 changes, so later changes to Button3 or Button5
        ' do not update it here.
        If Button3.Enabled = True And Button5.Enabled = True Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A new dialog is created on each click, and its result is ignored.
        PrintDialog1 = New PrintDialog
        PrintDialog1.ShowDialog()
    End Sub

    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo Err_Handle
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim cmdmat As OleDbCommand 'apro comando
        Dim sqlquery As String 'e sql
        Dim rdr As OleDbDataReader 'e reader
        Dim mat As String
        mat = ComboBox5.Text
        ' OleDb binds ? placeholders by position, so the name given below does not matter.
        sqlquery = "SELECT * FROM Materiale WHERE CodInterno=?"
        cmdmat = New OleDbCommand(sqlquery, objConnection)
        cmdmat.Parameters.AddWithValue("@CodInterno", mat)
        rdr = cmdmat.ExecuteReader()

        ' The result of Read is not checked: if no material matches, reading Item raises an error
        ' that goes to Err_Handle.
        rdr.Read()
        ' Columns are read by position (1, 4 and 8), so they depend on the column order of the
        ' Materiale table.
        TextBox11.Text = rdr.Item(1).ToString
        TextBox12.Text = rdr.Item(4).ToString
        ComboBox3.Text = rdr.Item(8).ToString
        rdr.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' RicavaIva runs only after the connection has been closed.
        RicavaIva()

        TextBox24.Text = ""
        Exit Sub
Err_Handle:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " & Me.Name.ToString() & vbCrLf + _
             "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim logfile1 As String = Application.StartupPath & "\" & "Error.log"
            System.IO.File.AppendAllText(logfile1, Now.Day.ToString + "/" + Now.Month.ToString + "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number.ToString & " Line:" & Erl() & " in Form " & _
                   Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
        ' rdr is Nothing if the error came before ExecuteReader, so it is checked before closing.
        If rdr IsNot Nothing AndAlso Not rdr.IsClosed Then
            rdr.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        ' The order is save, confirm, offer to print, clear the form, reload the customers, then
        ' the next number.
        emettifattura()
        MsgBox("Ordinazione salvata")
        richiedistampa()
        cancellatutto()
        riempicomboclienti()
        numerofattura()

    End Sub
    Private Sub controlloDS()
        On Error GoTo Err_Handle

        Dim DbacessoControllo As New OleDbCommand
        Dim data, ds As Object
        Dim control As OleDbCommand
        Dim myrreader As OleDbDataReader
        Dim RisultatoCon As Object
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        DbacessoControllo.Connection = objConnection

        ' Zero rows means the company header data is missing, and orders cannot be issued without
        ' it.
        data = "SELECT count(*) FROM DatiOrdinazione"

        control = New OleDbCommand(data, objConnection)
        myrreader = control.ExecuteReader
        myrreader.Read()
        RisultatoCon = myrreader.Item(0)
        myrreader.Close()
        ' RisultatoCon is an Object, so this comparison is late-bound.
        If RisultatoCon = 0 Then
            ds = MsgBox("ATTENZIONE!!!" & vbCr & "Prima di poter effettuare Ordinazioni è necessario" & vbCr & "inserire i Dati Socetari per l'intestazione" & vbCr & vbCr & "Si vuole Inserire i Dati Socetari ora?", MsgBoxStyle.YesNo)
            If ds = MsgBoxResult.Yes Then
                DatiFatt.MdiParent = Principale
                DatiFatt.Show()
                ' Both answers close this form, and the code then goes on to close the connection
                ' below.
                Me.Close()
            Else
                Me.Close()
            End If

        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()

        End If


        Exit Sub
Err_Handle:

        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " & Me.Name.ToString() & vbCrLf + _
             "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim logfile1 As String = Application.StartupPath & "\" & "Error.log"
            System.IO.File.AppendAllText(logfile1, Now.Day.ToString + "/" + Now.Month.ToString + "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number.ToString & " Line:" & Erl() & " in Form " & _
                   Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If

    End Sub

End Class
